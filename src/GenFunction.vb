Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Functions that the application's pages share: the session check, the log file, dates and
''' client script.
''' </summary>
Public Class GenFunction

    ''' <summary>
    ''' Sends a request that has no signed-in user to the sign-in page that the setting
    ''' SignInPage names, with the page asked for as ReturnUrl.
    ''' </summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session("UserCode") Is Nothing Then
            Dim signIn As String = VirtualPathUtility.ToAbsolute(ConfigurationManager.AppSettings("SignInPage"))
            context.Response.Redirect(signIn & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
        End If
    End Sub

    ''' <summary>
    ''' Appends a line with the message, the other texts given and the exception to the log file
    ''' that the setting LogFile names.
    ''' </summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal moduleName As String, ByVal detail As String)
        Dim line As New Text.StringBuilder(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture))
        For Each part As String In New String() {message, moduleName, detail}
            If Not String.IsNullOrEmpty(part) Then line.Append(" | ").Append(part)
        Next
        If ex IsNot Nothing Then line.Append(" | ").Append(ex.ToString())
        Dim logFile As String = HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile"))
        SyncLock GetType(GenFunction)
            File.AppendAllText(logFile, line.ToString() & Environment.NewLine)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads text written in the given format into result. Text in another form, such as
    ''' DateTime.ToString(), is read as the current culture writes it.
    ''' Returns False and leaves result as it was when the text is no date.
    ''' </summary>
    Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
        Dim value As Date
        If Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, value) _
            OrElse Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, value) Then
            result = value
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes a date value in the given format; a null value gives "".
    ''' </summary>
    Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return Convert.ToDateTime(value).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Registers a script block on the page, run once the document is ready when addScriptTag is set.
    ''' </summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then script = "$(document).ready(function() {   " + script + "});"
        ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
    End Sub

End Class
