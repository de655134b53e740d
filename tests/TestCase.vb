Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

' The tests share one database and one triage master: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The site that start.sh runs and its database, with the rows of one test: a patient, a doctor
''' and a hospital of its own.
''' </summary>
Public Class TestCase
    Implements IDisposable
    Public Const BaseUrl As String = "http://127.0.0.1:8080/"
    Public Shared ReadOnly LogFile As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/CareDesk.log")

    Public ReadOnly Id As String = Guid.NewGuid().ToString("N").Substring(0, 10)
    Public ReadOnly PtNo As String = "P" & Id
    Public ReadOnly DocCode As String = "D" & Id
    Public ReadOnly HoCode As String = "H" & Id
    Public ReadOnly Visit As String = "V" & Id

    ''' <summary>Adds the patient, the doctor in department "DT" & Id and both settings rows.</summary>
    Public Sub New(Optional ByVal loadHistory As String = "N", Optional ByVal blockEdit As Boolean = False)
        Exec("INSERT INTO patient_master VALUES ($1, 'Test patient')", PtNo)
        Exec("INSERT INTO doctor_master VALUES ($1, 'Test doctor', $2)", DocCode, "DT" & Id)
        Exec("INSERT INTO doctor_settings VALUES ($1, $2)", DocCode, loadHistory)
        Exec("INSERT INTO caredesk_settings VALUES ($1, $2)", HoCode, blockEdit)
    End Sub

    ''' <summary>The page's query for the test's visit; Pt_No is the test's patient unless given.</summary>
    Public Function Query(Optional ByVal ptNo As String = Nothing) As String
        Return "Pt_No=" & If(ptNo, Me.PtNo) & "&VisitNo=" & Visit & "&DoCode=" & DocCode & "&VisitDate=05/12/2026"
    End Function

    ''' <summary>Stores an ERASSESSMENT note of the visit and returns its NA_SLNO.</summary>
    Public Function AddNote(ByVal visitNo As String, ByVal triage As String, ByVal userCode As String) As Integer
        Return Scalar("INSERT INTO nurse_notes (na_type, pt_no, vs_slno, us_code, ent_date, triage) VALUES" &
                      " ('ERASSESSMENT', $1, $2, $3, now(), $4) RETURNING na_slno", PtNo, visitNo, userCode, triage)
    End Function

    Public Shared Function Scalar(ByVal sql As String, ParamArray ByVal values() As Object) As Object
        Using conn As New NpgsqlConnection("Host=127.0.0.1;Database=caredesk;Username=caredesk;Password=caredesk"), cmd As New NpgsqlCommand(sql, conn)
            conn.Open()
            For Each value In values
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = value})
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Shared Sub Exec(ByVal sql As String, ParamArray ByVal values() As Object)
        Scalar(sql, values)
    End Sub

    ''' <summary>Takes out the triage categories that the test added, whose names end in Id.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Exec("DELETE FROM triage_master WHERE triagename LIKE '%' || $1", Id)
    End Sub

    ''' <summary>A client with a session of its own, signed in through the sign-in stand-in.</summary>
    Public Function SignIn(ByVal userCode As String) As Browser
        Dim client As New Browser
        client.Get("SignIn.aspx?UserCode=" & userCode & "&HoCode=" & HoCode)
        Return client
    End Function
End Class

''' <summary>An HTTP client that keeps its session cookie and posts the page back as a browser does.</summary>
Public Class Browser
    Private ReadOnly _http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(TestCase.BaseUrl)}
    Public Property Url As String
    Public Property Html As String

    Public Function [Get](ByVal relativeUrl As String) As String
        Return Take(_http.GetAsync(relativeUrl).Result)
    End Function

    Public Function Open(ByVal query As String) As String
        Return [Get]("Caredesk/TriageAssessment.aspx?" & query)
    End Function

    ''' <summary>Posts the page last opened back through btnSave, with hdnTriage set to triage.</summary>
    Public Function Save(ByVal triage As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input[^>]*type=""hidden""[^>]*>")
            Dim value = Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value
            fields(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value) = WebUtility.HtmlDecode(value)
        Next
        fields("hdnTriage") = triage
        fields("__EVENTTARGET") = "btnSave"
        Return Take(_http.PostAsync(Url, New FormUrlEncodedContent(fields)).Result)
    End Function

    ''' <summary>The value of the hidden field with the given id on the page last opened.</summary>
    Public Function Field(ByVal id As String) As String
        Return Regex.Match(Html, "<input[^>]*id=""" & id & """[^>]*value=""([^""]*)""").Groups(1).Value
    End Function

    Private Function Take(ByVal response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri.ToString()
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class
