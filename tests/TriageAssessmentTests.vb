Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>The page's jobs, run through the host over HTTP as a signed-in user.</summary>
Public Class TriageAssessmentTests

    <Fact>
    Public Sub OpeningAVisitShowsTheTriageCategoriesAndItsStoredEntry()
        Using t As New TestCase
            ' Other, with code X, is added so the DoesNotContain below can check that it stays off
            ' the page.
            TestCase.Exec("INSERT INTO triage_master (triagename, triagedefault, color, fontcolor) VALUES" &
                          " ('Now' || $1, 'I', 'red', 'white'), ('Later' || $1, 'W', 'gold', 'black'), ('Other' || $1, 'X', 'blue', 'white')", t.Id)
            Dim naSlno = t.AddNote(t.Visit, "W", "U1")
            Dim page = t.SignIn("U1")
            Dim html = page.Open(t.Query())
            Assert.Contains("<input type='radio' class='triageRadio' id='OPtImedte' value='I'  name='OPtTriage'/>", html)
            ' The category's color becomes the label's background and border color, and its
            ' fontcolor the text color.
            Assert.Contains("style='background-color:red;color:white;cursor:pointer;border:1px solid;border-color:red'><b>Now" & t.Id, html)
            Assert.Contains("<b>Later" & t.Id, html)
            Assert.DoesNotContain("Other" & t.Id, html)
            ' The stored W is chosen by script on load and is also written into hdnTriage.
            Assert.Contains("$('#OPtWait').attr('checked', 'checked');", html)
            Assert.Equal("W", page.Field("hdnTriage"))
            Assert.Equal(naSlno.ToString(), page.Field("hdnNaSlno"))
            ' PageMode 1 makes the next save update note naSlno instead of creating one.
            Assert.Equal("1", page.Field("hdnPageMode"))
            ' hdnDeptCode holds the doctor's department, "DT" & Id, as the TestCase constructor
            ' stores it.
            Assert.Equal("DT" & t.Id, page.Field("hdnDeptCode"))
        End Using
    End Sub

    ''' <summary>
    ''' With triage_master empty, the page shows five fixed radios and no divtriagemaster block.
    ''' </summary>
    <Fact>
    Public Sub WithNoTriageCategoriesTheFixedRadiosShow()
        Dim t As New TestCase
        ' triage_master is shared by all tests, so it is copied aside and emptied. The Finally
        ' restores it even when an assertion fails, and because tests run one at a time, no other
        ' test sees it empty.
        TestCase.Exec("CREATE TABLE triage_kept AS SELECT * FROM triage_master; DELETE FROM triage_master")
        Try
            Dim html = t.SignIn("U1").Open(t.Query())
            Assert.Equal(5, Regex.Matches(html, "<input[^>]*type=""radio""[^>]*name=""OPtTriage""").Count)
            Assert.DoesNotContain("id=""divtriagemaster""", html)
        Finally
            TestCase.Exec("INSERT INTO triage_master SELECT * FROM triage_kept; DROP TABLE triage_kept")
        End Try
    End Sub

    <Fact>
    Public Sub WithBlockAssessmentEditOnlyTheAuthorMaySave()
        ' With BlockAssessmentEdit on, the note's author U1 keeps btnSave enabled, while U2 gets
        ' it disabled.
        Dim blocked As New TestCase(blockEdit:=True)
        blocked.AddNote(blocked.Visit, "W", "U1")
        Assert.True(SaveEnabled(blocked.SignIn("U1").Open(blocked.Query())))
        Assert.False(SaveEnabled(blocked.SignIn("U2").Open(blocked.Query())))

        ' This TestCase has a hospital of its own, so its setting False does not touch the first
        ' one; here U2 may save U1's note.
        Dim open As New TestCase(blockEdit:=False)
        open.AddNote(open.Visit, "W", "U1")
        Assert.True(SaveEnabled(open.SignIn("U2").Open(open.Query())))
    End Sub

    <Fact>
    Public Sub WithLoadHistoryAVisitWithoutEntryStaysEmpty()
        ' LoadHistory is "Y", but the patient's only note belongs to another visit, "Earlier" &
        ' Id.
        Dim t As New TestCase(loadHistory:="Y")
        t.AddNote("Earlier" & t.Id, "W", "U1")
        Dim page = t.SignIn("U1")
        Dim logged = LogLength()
        Dim html = page.Open(t.Query())
        ' The page opens in create mode with nothing chosen: no radio checked, hdnNaSlno 0 and
        ' PageMode 0.
        Assert.DoesNotContain("attr('checked', 'checked')", html)
        Assert.Equal("", page.Field("hdnTriage"))
        Assert.Equal("0", page.Field("hdnNaSlno"))
        Assert.Equal("0", page.Field("hdnPageMode"))
        ' An unchanged log length means loading wrote no failure.
        Assert.Equal(logged, LogLength())
    End Sub

    <Fact>
    Public Sub SavingCreatesTheEntryThenUpdatesIt()
        Dim t As New TestCase
        Dim page = t.SignIn("U1")
        page.Open(t.Query())
        ' The first save, made in PageMode 0, creates the note.
        Dim html = page.Save("W")
        Assert.Contains("ShowError('Info','Data Saved');", html)
        Dim naSlno = CInt(TestCase.Scalar("SELECT na_slno FROM nurse_notes WHERE pt_no = $1", t.PtNo))
        ' After saving, the page opens the saved entry by its NASLNO with the visit date
        ' URL-encoded. The captured query is reused below by the other user.
        Dim reopen = Regex.Match(html, "window.open\('TriageAssessment.aspx\?(NASLNO=" & naSlno & "&VisitDate=05%2F12%2F2026&[^']*)'").Groups(1).Value
        ' The visit date 05/12/2026 is read day first, so TRIAGE_DATE is stored as 2026-12-05.
        ' US_CODE is U1, and the entry and edit dates are today.
        Assert.Equal($"W|2026-12-05 00:00:00|U1|{Date.Today:yyyy-MM-dd}|{Date.Today:yyyy-MM-dd}", Stored(t))

        ' Another user re-saves the reopened entry: it is updated, and keeps its author.
        Dim other = t.SignIn("U2")
        other.Open(reopen)
        Assert.Equal("W", other.Field("hdnTriage"))
        Assert.Equal(naSlno.ToString(), other.Field("hdnNaSlno"))
        Assert.Equal("1", other.Field("hdnPageMode"))
        ' Saving O in update mode changes the triage to O, but US_CODE stays U1 and the count
        ' stays one.
        Assert.Contains("ShowError('Info','Data Saved');", other.Save("O"))
        Assert.Equal($"O|2026-12-05 00:00:00|U1|{Date.Today:yyyy-MM-dd}|{Date.Today:yyyy-MM-dd}", Stored(t))
        Assert.Equal(1L, TestCase.Scalar("SELECT count(*) FROM nurse_notes WHERE pt_no = $1", t.PtNo))
    End Sub

    <Fact>
    Public Sub SavingWithoutCategoryOrPatientStoresNothing()
        Dim t As New TestCase
        Dim page = t.SignIn("U1")
        page.Open(t.Query())
        ' An empty hdnTriage gives a warning instead of a save.
        Assert.Contains("ShowError('Warning','Please select triage category');", page.Save(""))
        ' An empty Pt_No, and then a query with no Pt_No at all, both make the save fail with this
        ' error.
        page.Open(t.Query(ptNo:=""))
        Assert.Contains("ShowError('Error','Unable to save triage assessments');", page.Save("W"))
        page.Open("VisitNo=" & t.Visit & "&DoCode=" & t.DocCode & "&VisitDate=05/12/2026")
        Assert.Contains("ShowError('Error','Unable to save triage assessments');", page.Save("W"))
        ' Counting by the visit covers all three attempts.
        Assert.Equal(0L, TestCase.Scalar("SELECT count(*) FROM nurse_notes WHERE vs_slno = $1", t.Visit))
    End Sub

    <Fact>
    Public Sub WithoutSessionThePageSendsToTheSignInStandIn()
        ' Without a session, the page redirects to SignIn.aspx with the requested page as
        ' ReturnUrl. Signing in there leads back to the page.
        Dim t As New TestCase
        Dim client As New Browser
        client.Open(t.Query())
        ' Captures everything after ReturnUrl= while still escaped, so it can be passed back
        ' unchanged below.
        Dim returnUrl = Regex.Match(client.Url, "^" & Regex.Escape(TestCase.BaseUrl) & "SignIn.aspx\?ReturnUrl=(.+)$").Groups(1).Value
        Assert.Equal("/Caredesk/TriageAssessment.aspx?" & t.Query(), Uri.UnescapeDataString(returnUrl))
        client.Get("SignIn.aspx?UserCode=U1&HoCode=" & t.HoCode & "&ReturnUrl=" & returnUrl)
        ' hdnVsSlno holding the test's visit shows that the triage page opened after sign-in.
        Assert.Equal(t.Visit, client.Field("hdnVsSlno"))
    End Sub

    <Fact>
    Public Sub AFailureWhileLoadingIsLoggedAndThePageOpens()
        ' A patient number with no patient row makes loading fail. The failure is logged with its
        ' method and query, and the page still opens.
        Dim t As New TestCase
        Dim logged = LogLength()
        Dim page = t.SignIn("U1")
        page.Open(t.Query(ptNo:="Missing" & t.Id))
        Assert.Equal(t.Visit, page.Field("hdnVsSlno"))
        ' Substring skips what the log held before, so only lines written by this test are
        ' searched.
        Dim log = File.ReadAllText(TestCase.LogFile).Substring(logged)
        Assert.Contains("Method : LoadPatientDetails", log)
        Assert.Contains("Pt_No=Missing" & t.Id, log)
    End Sub

    Private Shared Function SaveEnabled(ByVal html As String) As Boolean
        ' btnSave counts as disabled when "disabled" appears anywhere in its input tag.
        Return Not Regex.Match(html, "<input[^>]*name=""btnSave""[^>]*>").Value.Contains("disabled")
    End Function

    Private Shared Function LogLength() As Integer
        ' A log that does not exist yet counts as length 0, so the first lines written still show
        ' up as growth.
        Return If(File.Exists(TestCase.LogFile), File.ReadAllText(TestCase.LogFile).Length, 0)
    End Function

    ''' <summary>TRIAGE, TRIAGE_DATE, US_CODE and the days of ENT_DATE and EDIT_DATE of the patient's entry.</summary>
    Private Shared Function Stored(ByVal t As TestCase) As String
        ' concat_ws joins the fields with | and skips nulls, so the expected strings above have
        ' five parts only when every field is set.
        Return TestCase.Scalar("SELECT concat_ws('|', triage, to_char(triage_date, 'YYYY-MM-DD HH24:MI:SS'), us_code," &
                               " to_char(ent_date, 'YYYY-MM-DD'), to_char(edit_date, 'YYYY-MM-DD')) FROM nurse_notes WHERE pt_no = $1", t.PtNo)
    End Function

End Class
