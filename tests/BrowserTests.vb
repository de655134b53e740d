Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>The page's client script, in Debian's headless Chromium driven through chromium-driver.</summary>
Public Class BrowserTests

    ''' <summary>
    ''' Drives the triage page in a headless browser. Saving with nothing chosen is refused,
    ''' choosing Wait and saving stores W and reloads with W chosen, and Tab and Space choose a
    ''' radio.
    ''' </summary>
    <Fact>
    Public Sub ChoosingWaitAndSavingStoresItAndReopensTheEntry()
        Using t As New TestCase
            TestCase.Exec("INSERT INTO triage_master (triagename, triagedefault) VALUES ('Now' || $1, 'I'), ('Later' || $1, 'W')", t.Id)
            Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
            options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking",
                                 "--disable-component-update", "--disable-sync", "--no-first-run")
            ' Collecting every browser log level lets the last assertion search the log for severe
            ' script errors.
            options.SetLoggingPreference(LogType.Browser, LogLevel.All)
            Using driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
                Dim wait As New WebDriverWait(driver, TimeSpan.FromSeconds(30))
                ' The sign-in page signs in U1 at the test's hospital and then forwards to
                ' ReturnUrl, which opens the triage page for the test's visit.
                driver.Navigate().GoToUrl(TestCase.BaseUrl & "SignIn.aspx?UserCode=U1&HoCode=" & t.HoCode &
                                          "&ReturnUrl=" & Uri.EscapeDataString("/Caredesk/TriageAssessment.aspx?" & t.Query()))
                driver.FindElement(By.Id("btnSave")).Click()
                ' With no category chosen, saving shows this warning.
                wait.Until(Function(d) d.FindElement(By.Id("divErrorMessage")).Text = "Please select triage category")

                ' The page reloads right after it shows "Data Saved": sessionStorage keeps the message, and
                ' the mark on this window is gone once the page is loaded again.
                driver.ExecuteScript("window.beforeSave = true; var show = ShowError;" &
                                     "ShowError = function (kind, text) { show(kind, text); sessionStorage.message = $('#divMessage').text(); };")
                ' Clicking the label, as a user would, chooses the Wait radio.
                driver.FindElement(By.CssSelector("label[for='OPtWait']")).Click()
                driver.FindElement(By.Id("btnSave")).Click()
                ' window.beforeSave is gone only once a new document replaces this one, so this
                ' waits for the reload after the save and not just for the current page.
                wait.Until(Function(d) CBool(driver.ExecuteScript("return window.beforeSave === undefined && document.readyState == 'complete';")))
                Assert.Equal("W", CStr(driver.ExecuteScript("return $(""input[name='OPtTriage']:checked"").val();")))
                Assert.Equal("Data Saved", CStr(driver.ExecuteScript("return sessionStorage.message;")))
                ' Reads the stored triage straight from the database to confirm that the save
                ' reached it.
                Assert.Equal("W", CStr(TestCase.Scalar("SELECT triage FROM nurse_notes WHERE pt_no = $1", t.PtNo)))

                ' Tab moves from one triage radio to the next, and Space chooses it.
                driver.ExecuteScript("$('.triageRadio:first').focus();")
                driver.SwitchTo().ActiveElement().SendKeys(Keys.Tab)
                driver.SwitchTo().ActiveElement().SendKeys(Keys.Space)
                ' After Tab and Space, hdnTriage must hold the second radio's value, which shows
                ' that the client script copies the chosen radio into the hidden field.
                Assert.Equal(CStr(driver.ExecuteScript("return $('.triageRadio').eq(1).val();")), CStr(driver.ExecuteScript("return $('#hdnTriage').val();")))
                ' Entries with "Failed to load resource" are left out, so only other severe errors
                ' fail the test.
                Assert.Empty(driver.Manage().Logs.GetLog(LogType.Browser).Where(
                    Function(entry) entry.Level = LogLevel.Severe AndAlso Not entry.Message.Contains("Failed to load resource")))
            End Using
        End Using
    End Sub

End Class
