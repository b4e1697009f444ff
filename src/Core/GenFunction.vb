Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        ''' <summary>
        ''' Registers a script that runs after full and partial (UpdatePanel) postbacks. With onLoad
        ''' it waits until the document is ready, after the page's own ready handlers.
        ''' </summary>
        Public Sub RunScript(page As Page, script As String, onLoad As Boolean)
            If onLoad Then script = "$(function () { " & script & " });"
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        End Sub

        ''' <summary>Appends the message and the exception to App_Data/Error.log.</summary>
        Public Sub AddToLogFile(message As String, ex As Exception, userName As String, screenName As String)
            File.AppendAllText(Hosting.HostingEnvironment.MapPath("~/App_Data/Error.log"),
                Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & userName & " " & screenName & " " & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
