' Searches records by service number and shows the matches in a repeater inside an update panel.
' The Search and Show buttons both call GetData, which reads the text box and checkbox, asks
' RegistrationBLL for rows filtered by the session's hocode, and binds the result. Clear resets
' the inputs and empties the list. Every page load registers the setPageNation client script
' again. Exceptions in the search and clear paths are written to the log file and are not shown to
' the user.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Public Class OP_ServiceNumberWiseSearch
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents hdnservno As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtserviceno As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkstart As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnshow As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnClear As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rptserviceno As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim genfun As New GenFunction
    Dim _registrationBLL As New RegistrationBLL
    Dim mhcode As String = ""

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' The entered service number is uppercased before the query, so 'ab12' is sent as 'AB12'. The
    ''' checkbox state and the session's hocode are passed on unchanged.
    ''' </summary>
    Sub GetData()
        Try
            Dim objHospSetting As New HospitalSettingsDto
            Dim sno As String = txtserviceno.Text.ToUpper
            If sno <> "" Then
                Dim table As DataTable = _registrationBLL.GetServiceNumberWiseSearch(sno, Session("hocode"), chkstart.Checked)
                If table.Rows.Count > 0 Then
                    ' The Photo column is given only a default value, so every returned row gets
                    ' the same folder path, WebImagePath followed by \PatientPhoto\.
                    Dim dc As New DataColumn
                    dc.ColumnName = "Photo"
                    dc.DefaultValue = objHospSetting.WebImagePath & "\PatientPhoto\"
                    table.Columns.Add(dc)

                    rptserviceno.DataSource = table
                    rptserviceno.DataBind()
                Else
                    ' Binding Nothing empties the repeater, so rows from an earlier search do not
                    ' stay next to the No data found warning.
                    rptserviceno.DataSource = Nothing
                    rptserviceno.DataBind()
                    genfun.RunScript(Me, "ShowError('Warning','" + "No data found" + "');", False)
                    Return
                End If
            Else
                ' When the box is empty, the query is skipped and focus goes back to the service
                ' number box.
                genfun.RunScript(Me, "ShowError('Warning','" + "Enter Service Number " + "');", False)
                ScriptManager1.SetFocus(txtserviceno)
                Return
            End If
        Catch ex As Exception
            genfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' This runs on every request, postbacks included, so the setPageNation script is registered
    ''' again after each partial refresh.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        genfun.RunScript(Me, "setPageNation();", True)
    End Sub

    ''' <summary>
    ''' Show and Search share GetData, so both buttons check the input and run the query the same
    ''' way.
    ''' </summary>
    Protected Sub btnshow_ServerClick(sender As Object, e As EventArgs) Handles btnshow.ServerClick
        GetData()

    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        GetData()

    End Sub

    Protected Sub btnClear_ServerClick(sender As Object, e As EventArgs) Handles btnClear.ServerClick
        Try
            txtserviceno.Text = ""
            ' Clear sets the checkbox back to checked and unbinds the repeater, then moves focus
            ' back to the service number box.
            chkstart.Checked = True
            rptserviceno.DataSource = Nothing
            rptserviceno.DataBind()
            ScriptManager1.SetFocus(txtserviceno)
        Catch ex As Exception
            genfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
End Class
