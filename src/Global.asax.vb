Namespace ASP
    Public Class global_asax
        Inherits HttpApplication

        Sub Session_Start(sender As Object, e As EventArgs)
            ' The hospital that this installation serves.
            Session("hocode") = ConfigurationManager.AppSettings("HospitalCode")
        End Sub
    End Class
End Namespace
