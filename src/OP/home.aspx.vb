Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
''' <summary>
''' With Page=Patient, the record of the session's hospital's patient PtNo. CONTEXT and DoCode are
''' only carried: this part of the application has no edit form.
''' </summary>
Public Class OP_home
    Inherits System.Web.UI.Page

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rptPatient As Global.System.Web.UI.WebControls.Repeater

    Dim genfun As New GenFunction
    Dim _registrationBLL As New RegistrationBLL

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If Request("Page") <> "Patient" Then Return
            Dim table As DataTable = _registrationBLL.GetPatient(Request("PtNo"), Session("hocode"))
            If table.Rows.Count = 0 Then
                lblMessage.Text = "No patient found"
                Return
            End If
            table.Columns.Add(New DataColumn("Photo", GetType(String)) With {.DefaultValue = New HospitalSettingsDto().WebImagePath & "\PatientPhoto\"})
            rptPatient.DataSource = table
            rptPatient.DataBind()
        Catch ex As Exception
            genfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
