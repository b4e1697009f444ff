Namespace Cylaza.Mediware.CAS.Core
    Public Class RegistrationBLL
        ''' <summary>
        ''' Every query built on this text must append one condition, because it ends in "AND ". The
        ''' hocode filter is always applied, so a patient from another hospital never matches.
        ''' </summary>
        Const SelectPatients = "SELECT ptc_servno, pt_no, ptd_date, ptphoto, sac_alias, ptc_ptname, sex FROM patient WHERE hocode = @hocode AND "

        ''' <summary>
        ''' The hospital's patients whose service number starts with serviceNo (fromStarting) or
        ''' equals it.
        ''' </summary>
        Public Function GetServiceNumberWiseSearch(serviceNo As String, hospitalCode As String, fromStarting As Boolean) As DataTable
            ' With fromStarting, "TS100" in hospital 1 matches TS100 and TS1001. Without it, only
            ' TS100 matches. Rows come back ordered by service number, which the caller's paging
            ' relies on.
            Return GetTable(SelectPatients & If(fromStarting, "starts_with(ptc_servno, @servno)", "ptc_servno = @servno") & " ORDER BY ptc_servno",
                "@servno", serviceNo, "@hocode", hospitalCode)
        End Function

        ''' <summary>The hospital's patient with that UHID.</summary>
        Public Function GetPatient(ptNo As String, hospitalCode As String) As DataTable
            Return GetTable(SelectPatients & "pt_no = @ptno", "@ptno", ptNo, "@hocode", hospitalCode)
        End Function

        ''' <summary>Runs the query on the HIS connection; values holds parameter names and values in turn.</summary>
        Private Function GetTable(sql As String, ParamArray values() As Object) As DataTable
            ' The provider is resolved from the "HIS" connection string's ProviderName, so this
            ' code builds its commands through whatever ADO.NET factory is registered under that
            ' name.
            Dim settings = ConfigurationManager.ConnectionStrings("HIS")
            Dim factory = DbProviderFactories.GetFactory(settings.ProviderName)
            Using connection = factory.CreateConnection()
                connection.ConnectionString = settings.ConnectionString
                Dim command = connection.CreateCommand()
                command.CommandText = sql
                ' values is read in pairs, name then value. An odd count makes values(i + 1) throw
                ' an IndexOutOfRangeException.
                For i = 0 To values.Length - 1 Step 2
                    Dim parameter = command.CreateParameter()
                    parameter.ParameterName = values(i)
                    parameter.Value = values(i + 1)
                    command.Parameters.Add(parameter)
                Next
                Dim adapter = factory.CreateDataAdapter()
                adapter.SelectCommand = command
                Dim table As New DataTable
                ' Fill opens the closed connection itself and closes it afterwards. Using then
                ' disposes it even if the query throws, and the exception propagates to the page.
                adapter.Fill(table)
                Return table
            End Using
        End Function
    End Class
End Namespace
