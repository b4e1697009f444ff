''' <summary>Drives the started site (run.sh) in headless Chromium on patients of its own.</summary>
Public Class PageTests
    Implements IDisposable

    Const Site = "http://127.0.0.1:8080/OP/"
    ''' <summary>
    ''' Climbs from the test output folder to src/App_Data/Error.log, the file that
    ''' GenFunction.AddToLogFile appends to.
    ''' </summary>
    Shared ReadOnly LogFile As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/Error.log")
    ReadOnly Driver As ChromeDriver

    Sub New()
        ' Removes TT rows left by an earlier or failed run before seeding, so duplicates never
        ' appear in result counts.
        Sql("DELETE FROM patient WHERE pt_no LIKE 'TT%'")
        AddPatient("1", "TT1", "TS100", "Mr.", "Ravi", "Male")
        AddPatient("1", "TT2", "TS1001", "Mrs", "Sita", "Female")
        ' TT3's service number also starts with TS100 but belongs to hospital 2. It must stay
        ' hidden because the site's HospitalCode setting gives sessions hospital 1.
        AddPatient("2", "TT3", "TS1002", "Mr.", "Other", "Male")
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking", "--disable-component-update", "--disable-sync")
        options.SetLoggingPreference(LogType.Browser, LogLevel.All)
        Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        Driver.Manage().Timeouts().ImplicitWait = TimeSpan.FromSeconds(5)
        ' xUnit builds a fresh instance per test, so every test starts on the search page with
        ' freshly seeded data.
        Driver.Navigate().GoToUrl(Site & "ServiceNumberWiseSearch.aspx")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Driver.Quit()
        Sql("DELETE FROM patient WHERE pt_no LIKE 'TT%'")
    End Sub

    ''' <summary>
    ''' Npgsql binds unnamed parameters by position to $1, $2 and so on, in the order the values are
    ''' passed.
    ''' </summary>
    Shared Sub Sql(text As String, ParamArray values() As Object)
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Database=his;Username=his;Password=his")
            connection.Open()
            Dim command As New NpgsqlCommand(text, connection)
            For Each value In values
                command.Parameters.Add(New NpgsqlParameter With {.Value = value})
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    Shared Sub AddPatient(hospital As String, ptNo As String, serviceNo As String, salutation As String, name As String, sex As String)
        ' The values follow the patient table's column order, with an empty photo.
        Sql("INSERT INTO patient VALUES ($1, $2, $3, DATE '2026-03-05', '', $4, $5, $6)", hospital, ptNo, serviceNo, salutation, name, sex)
    End Sub

    Function Js(script As String) As Object
        Return Driver.ExecuteScript(script)
    End Function

    ''' <summary>Types the text, then Enter or Show, and waits for the partial postback.</summary>
    Sub Search(text As String, Optional fromStarting As Boolean = True, Optional enter As Boolean = False)
        ' Clicks the box only when its state differs, since a click toggles it.
        If Driver.FindElement(By.Id("chkstart")).Selected <> fromStarting Then Driver.FindElement(By.Id("chkstart")).Click()
        Driver.FindElement(By.Id("txtserviceno")).Clear()
        Driver.FindElement(By.Id("txtserviceno")).SendKeys(text & If(enter, Keys.Enter, ""))
        ' Enter submits the form itself, so only the Show button path needs a click.
        If enter Then WaitForPostBack() Else Click("btnshow")
    End Sub

    Sub Click(id As String)
        Driver.FindElement(By.Id(id)).Click()
        WaitForPostBack()
    End Sub

    Sub WaitForPostBack()
        Dim wait As New Support.UI.WebDriverWait(Driver, TimeSpan.FromSeconds(20))
        ' Polls the ASP.NET AJAX PageRequestManager until no partial postback is running. The 300
        ' ms pause then lets scripts registered by the response run before the test reads the
        ' page.
        wait.Until(Function(d) CBool(Js("return !Sys.WebForms.PageRequestManager.getInstance().get_isInAsyncPostBack()")))
        Threading.Thread.Sleep(300)
    End Sub

    Function Rows() As String()
        ' Only rows with the Selectedrow class count, and each row's text joins its cells with
        ' spaces.
        Return Driver.FindElements(By.CssSelector("#gvDetails tr.Selectedrow")).Select(Function(row) row.Text).ToArray()
    End Function

    Function Dialog() As String
        ' Produces, for example, "Warning: No data found", the dialog title and message joined.
        Return Driver.FindElement(By.CssSelector(".ui-dialog-title")).Text & ": " & Driver.FindElement(By.CssSelector(".ui-dialog-content")).Text
    End Function

    <Fact>
    Sub OpensWithJQueryUIButtonsAndNoScriptError()
        Assert.Contains("ui-button", Driver.FindElement(By.Id("btnshow")).GetAttribute("class"))
        ' Missing-favicon errors are ignored, while any other severe console entry fails the test.
        Assert.Empty(Driver.Manage().Logs.GetLog(LogType.Browser).Where(Function(entry) entry.Level = LogLevel.Severe AndAlso Not entry.Message.Contains("favicon")))
    End Sub

    <Fact>
    Sub EmptyBoxWarnsAndFocusesTheBox()
        Search("")
        Assert.Equal("Warning: Enter Service Number", Dialog())
        Assert.Equal("txtserviceno", Driver.SwitchTo().ActiveElement().GetAttribute("id"))
    End Sub

    <Fact>
    Sub TwelveResultsPageAsTenAndTwo()
        ' Adds PG101 to PG112, so a page size of ten leaves PG111 and PG112 on the second page.
        For i = 1 To 12
            AddPatient("1", "TT1" & i, "PG" & (100 + i), "Ms", "Patient" & i, "Female")
        Next
        Search("PG")
        Assert.Equal(10, Rows().Length)
        ' data-dt-idx is zero-based, so index 1 is the second page.
        Driver.FindElement(By.CssSelector(".dt-paging-button[data-dt-idx='1']")).Click()
        Assert.Equal({"PG111", "PG112"}, Rows().Select(Function(row) row.Split(" "c)(0)))
    End Sub

    <Fact>
    Sub PhotoClickOpensThatPatientsRecord()
        Search("TS100")
        ' Results are ordered TS100 then TS1001, so the second photo belongs to TT2.
        Driver.FindElements(By.CssSelector(".PInfoTd"))(1).Click()
        Driver.SwitchTo().Frame(Driver.FindElement(By.CssSelector(".ui-dialog iframe")))
        Assert.Contains("UHID TT2", Driver.FindElement(By.Id("form1")).Text)
        Assert.Contains("Patient Name Mrs. Sita", Driver.FindElement(By.Id("form1")).Text)
        ' TT3 exists but in hospital 2, so the session's hospital code hides it.
        Driver.Navigate().GoToUrl(Site & "home.aspx?Page=Patient&PtNo=TT3")
        Assert.Equal("No patient found", Driver.FindElement(By.TagName("body")).Text)
    End Sub

    <Fact>
    Sub F12ShowsHi()
        Driver.FindElement(By.TagName("body")).SendKeys(Keys.F12)
        Assert.Equal("hi", Driver.SwitchTo().Alert().Text)
        Driver.SwitchTo().Alert().Accept()
    End Sub

    <Fact>
    Sub PrefixSearchListsOnlyTheSessionsHospital()
        Search("ts100")
        Assert.Equal({"TS100 TT1 05/03/2026 Mr. Ravi Male", "TS1001 TT2 05/03/2026 Mrs. Sita Female"}, Rows())
    End Sub

    <Fact>
    Sub ExactSearchByEnter()
        ' Exact matching drops TS1001, which prefix matching would include.
        Search("TS100", False, True)
        Assert.Equal({"TS100 TT1 05/03/2026 Mr. Ravi Male"}, Rows())
    End Sub

    <Fact>
    Sub NoMatchLeavesNoEarlierResults()
        Search("TS100")
        ' The second search must replace the first one's rows rather than keep them.
        Search("NOSUCH")
        Assert.Empty(Rows())
        Assert.Equal("Warning: No data found", Dialog())
    End Sub

    <Fact>
    Sub ClearEmptiesBoxTicksFromStartingAndDropsResults()
        Search("TS100", False)
        Click("btnClear")
        Assert.Equal("", Driver.FindElement(By.Id("txtserviceno")).GetAttribute("value"))
        Assert.True(Driver.FindElement(By.Id("chkstart")).Selected)
        Assert.Empty(Rows())
    End Sub

    <Fact>
    Sub FailedSearchIsLoggedAndNotShown()
        Dim before = If(File.Exists(LogFile), File.ReadAllText(LogFile).Length, 0)
        ' Renaming the table makes the page's query fail. Finally restores the name even if Search
        ' throws, so the other tests keep working.
        Sql("ALTER TABLE patient RENAME TO patient_away")
        Try
            Search("TS100")
        Finally
            Sql("ALTER TABLE patient_away RENAME TO patient")
        End Try
        ' Only the text appended since the recorded length is checked, so older log entries cannot
        ' satisfy the assertion.
        Assert.Contains("Method : GetData", File.ReadAllText(LogFile).Substring(before))
        Assert.Empty(Rows())
        ' The database error text must not reach the page.
        Assert.DoesNotContain("patient_away", Driver.PageSource)
    End Sub
End Class
