Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalSettingsDto
        ''' <summary>Web path of the hospital's images, from the WebImagePath appSetting.</summary>
        Public Property WebImagePath As String = ConfigurationManager.AppSettings("WebImagePath")
    End Class
End Namespace
