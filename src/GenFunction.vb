Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

''' <summary>Helpers the pages share: client scripts, the log file, dates and the session check.</summary>
Public Class GenFunction

    ''' <summary>
    ''' Registers a script that runs once the form's controls exist, on full and partial postbacks.
    ''' With onReady the script waits for the document to be ready.
    ''' </summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal onReady As Boolean)
        If onReady Then
            script = "$(function () { " & script & " });"
        End If
        ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
    End Sub

    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal extra As String)
        Dim path As String = ConfigurationManager.AppSettings("LogFile")
        If String.IsNullOrEmpty(path) Then Exit Sub
        If HttpContext.Current IsNot Nothing Then path = HttpContext.Current.Server.MapPath(path)
        Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message
        If ex IsNot Nothing Then line &= Environment.NewLine & ex.ToString()
        If Not String.IsNullOrEmpty(userCode & extra) Then line &= " " & userCode & " " & extra
        SyncLock GetType(GenFunction)
            File.AppendAllText(path, line & Environment.NewLine)
        End SyncLock
    End Sub

    Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(Trim(text), format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
    End Function

    Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
        If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = "" Then Return ""
        Return CDate(value).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Sends a browser with no signed-in user to the sign-in page, which brings it back.</summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session("UserCode") Is Nothing Then
            context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
        End If
    End Sub

    Public Function GetClientIPAddress() As String
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim forwarded As String = request.ServerVariables("HTTP_X_FORWARDED_FOR")
        If Not String.IsNullOrEmpty(forwarded) Then Return forwarded.Split(","c)(0).Trim()
        Return request.UserHostAddress
    End Function
End Class
