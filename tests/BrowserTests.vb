Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>In headless Chromium: the look-up, the pickers, the messages, as a person uses them.</summary>
Public Class BrowserTests
    Implements IDisposable

    Private ReadOnly Driver As ChromeDriver
    Private ReadOnly Wait As WebDriverWait

    ''' <summary>
    ''' xUnit builds a new instance for each Fact and disposes it afterwards, so each test gets its
    ''' own browser and a fresh signed-in form for patient P0002.
    ''' </summary>
    Public Sub New()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
            "--disable-component-update", "--disable-sync", "--disable-dev-shm-usage", "--window-size=1400,1000")
        Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options, TimeSpan.FromMinutes(3))
        Wait = New WebDriverWait(Driver, TimeSpan.FromSeconds(30))
        ' The form is redrawn after each postback. Ignoring stale-element errors lets a wait retry
        ' its condition instead of failing on an element from the old page.
        Wait.IgnoreExceptionTypes(GetType(StaleElementReferenceException))
        ' This navigation ends on a page with the sign-in fields. After sign-in, the wait for
        ' txtPatientName confirms the requisition form has loaded.
        Driver.Navigate().GoToUrl(FormClient.Site & "/src/BloodRequest.aspx?Pt_No=P0002&EditVal=&Cmodule=NS")
        Driver.FindElement(By.Id("txtUserCode")).SendKeys("NURSE1")
        Driver.FindElement(By.Id("txtHoCode")).SendKeys("H1")
        Driver.FindElement(By.Id("btnSignIn")).Click()
        Wait.Until(Function(d) d.FindElements(By.Id("txtPatientName")).Count > 0)
    End Sub

    Private Function Footer(ByVal Name As String) As IWebElement
        ' Grid footer controls get naming-container prefixes, so the match is on a name ending in
        ' "$" plus the field name. FindElement takes the first such element.
        Return Driver.FindElement(By.CssSelector("[name$='$" & Name & "']"))
    End Function

    ''' <summary>Types into a look-up field and clicks the offered item.</summary>
    Private Sub Pick(ByVal Field As String, ByVal Typed As String, ByVal Item As String)
        Footer(Field).Click()
        Footer(Field).SendKeys(Typed)
        ' Waits until the autocomplete menu shows a visible entry whose text equals Item exactly.
        ' A prefix match does not count.
        Wait.Until(Function(d) d.FindElements(By.XPath("//ul[contains(@class,'ui-autocomplete')]//div[text()='" & Item & "']")).Any(Function(e) e.Displayed)).ToString()
        ' Clicking the entry fills the visible text and the hidden code field; the test checks the
        ' code next.
        Driver.FindElements(By.XPath("//ul[contains(@class,'ui-autocomplete')]//div[text()='" & Item & "']")).First(Function(e) e.Displayed).Click()
    End Sub

    ''' <summary>Opens the date-and-time picker of a field and clicks the 20th day and the time it offers.</summary>
    Private Sub PickDate(ByVal Id As String)
        Driver.FindElement(By.Id(Id)).Click()
        ' Day 20 of the shown month is chosen, excluding greyed days of the neighbouring months,
        ' then the highlighted current time. Each click sits inside Wait.Until, so it retries
        ' until the picker has drawn that part.
        For Each part In {".xdsoft_date[data-date='20']:not(.xdsoft_other_month)", ".xdsoft_time.xdsoft_current"}
            Wait.Until(Function(d)
                           Dim e = d.FindElements(By.CssSelector(".xdsoft_datetimepicker " & part)).FirstOrDefault(Function(x) x.Displayed)
                           e?.Click()
                           Return e IsNot Nothing
                       End Function)
        Next
    End Sub

    ''' <summary>The text of the first message shown that starts with the given text.</summary>
    Private Function Message(Optional ByVal Start As String = "") As String
        ' With the default empty Start, any non-empty message matches. Wait.Until keeps polling
        ' while the result is Nothing.
        Return Wait.Until(Function(d) d.FindElements(By.CssSelector(".formMessage")).Select(Function(e) e.Text).FirstOrDefault(Function(t) t <> "" AndAlso t.StartsWith(Start)))
    End Function

    <Fact>
    Public Sub APersonFillsInAndSavesARequisition()
        Pick("txtComponentName", "RB", "RBC")
        Assert.Equal("C01", Footer("txtComponentNamehideList").GetAttribute("value"))
        Pick("txtTypeName", "Wa", "Washed")
        Assert.Equal("T03", Footer("txtTypeNamehideList").GetAttribute("value"))
        ' "2x" is typed, yet the database check below expects 2 pints stored.
        Footer("txtPints").SendKeys("2x")
        Footer("imgAdd").Click()
        ' Waits for the add postback to list exactly one row carrying component code C01.
        Wait.Until(Function(d) d.FindElements(By.CssSelector("[name$='$hidComponentCode'][value='C01']")).Count = 1)
        PickDate("txtRequestedDT")
        ' The displayed request time is kept so it can be compared verbatim with the stored value,
        ' formatted the same way.
        Dim requested = Driver.FindElement(By.Id("txtRequestedDT")).GetAttribute("value")
        PickDate("txtRequiredDT")
        Assert.Matches("^20/\d\d/\d{4} \d\d:\d\d:\d\d [AP]M$", Driver.FindElement(By.Id("txtRequiredDT")).GetAttribute("value"))
        Driver.FindElement(By.CssSelector("#DRPrequirementType option[value='R']")).Click()
        Driver.FindElement(By.CssSelector("#DRPtypeRequest option[value='A']")).Click()
        Driver.FindElement(By.CssSelector("#DRPBloodGroupTest option[value='I']")).Click()
        Driver.FindElement(By.Id("chkTransfusionInfo")).Click()
        Driver.FindElement(By.Id("txtTransfusionRemarks")).SendKeys("None before")
        Driver.FindElement(By.Id("btnRegistration")).Click()
        Assert.Equal("Blood requisition saved.", Message())
        ' "Request number " is 15 characters long, so Substring(15) turns "Request number
        ' BR000042" into "BR000042".
        Dim number = Message("Request number ")
        Assert.Equal("P0002|2|None before|" & requested, FormClient.Scalar("SELECT concat_ws('|', r.br_ptno, d.brd_pints, r.br_remarkpretransfuse, " &
            "to_char(r.br_requesteddt, 'DD/MM/YYYY HH12:MI:SS AM')) FROM bloodrequest r " &
            "JOIN bloodrequestdetl d USING (br_code, ho_code) WHERE r.br_code = @c AND d.bct_code = 'T03'", "c", number.Substring(15)))
    End Sub

    <Fact>
    Public Sub ABlankComponentShowsTheWarning()
        ' Pints are filled but the component is left blank, so the form's first check refuses the
        ' add.
        Footer("txtPints").SendKeys("1")
        Footer("imgAdd").Click()
        Assert.Equal("Component name cannot be blank", Message())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Quit ends both the browser and the driver process after each test.
        Driver.Quit()
    End Sub
End Class
