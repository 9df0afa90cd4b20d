Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the site that host/test.sh serves (SITE_URL) as a browser does: signs in through the
''' sign-in stand-in, keeps the session cookie, reads the form of the page it got and posts it back.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' SITE_URL names the site when it is set, otherwise a local default; every request path is
    ''' appended to it as it stands, so callers pass paths that begin with a slash.
    ''' </summary>
    Public Shared ReadOnly Url As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8095")
    Private ReadOnly _client As HttpClient
    Public Html As String
    Public Location As String
    Public Form As New Dictionary(Of String, String)

    Public Sub New(Optional ByVal signIn As Boolean = True)
        ' Redirects are not followed automatically, so Send can see each Location header and
        ' choose what to follow; the cookie container carries the session cookie from sign-in to
        ' every later request of this instance.
        _client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False})
        ' Sign-in is a plain GET whose query carries the user, hospital and counter; a Browser
        ' made with signIn False never sends it and stays anonymous.
        If signIn Then [Get]("/Login.aspx?UserCode=U01&UserName=cashier&HoCode=01&IpCounter=1")
    End Sub

    Public Function [Get](ByVal path As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, Url & path))
    End Function

    ''' <summary>Posts the form back as the hidden button or control <paramref name="target"/> does.</summary>
    Public Function PostBack(ByVal path As String, ByVal target As String, ByVal ParamArray fields As String()) As String
        ' Working on a copy leaves Form as the page sent it, so the same page can be posted back
        ' again with other fields.
        Dim values As New Dictionary(Of String, String)(Form)
        ' The event target tells the server which control raised the post; callers that pass an
        ' empty target instead name a button and its caption in fields, which posts as a click of
        ' that button.
        values("__EVENTTARGET") = target
        values("__EVENTARGUMENT") = ""
        ' fields holds name and value in turn, so an odd count runs past the end; a pair overrides
        ' a field of the same name read from the page.
        For i As Integer = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        Return Send(New HttpRequestMessage(HttpMethod.Post, Url & path) With {.Content = New FormUrlEncodedContent(values)})
    End Function

    ''' <summary>Calls a page method with a JSON body, as the page script does.</summary>
    Public Function PageMethod(ByVal path As String, ByVal json As String) As String
        Dim message As New HttpRequestMessage(HttpMethod.Post, Url & path)
        message.Content = New StringContent(json, Text.Encoding.UTF8, "application/json")
        Return Send(message)
    End Function

    Private Function Send(ByVal message As HttpRequestMessage) As String
        Dim response As HttpResponseMessage = _client.SendAsync(message).Result
        Location = If(response.Headers.Location Is Nothing, Nothing, response.Headers.Location.ToString())
        Html = response.Content.ReadAsStringAsync().Result
        ' Only a redirect to the advance page is followed, as a GET resolved against the requested
        ' path, so a relative IPAdvance.aspx?SlNo=X after a post to /IP/IPAdvance.aspx becomes
        ' /IP/IPAdvance.aspx?SlNo=X; any other redirect, including one to the sign-in page, stays
        ' in Location for the test to check.
        If Location IsNot Nothing AndAlso Location.Contains("Login.aspx") = False AndAlso Location.Contains("IPAdvance.aspx") Then
            Return [Get](New Uri(New Uri(Url & message.RequestUri.AbsolutePath), Location).PathAndQuery)
        End If
        ReadForm()
        Return Html
    End Function

    Private Sub ReadForm()
        ' A response without a form, such as a page method's JSON, leaves Form as it was, so a
        ' page method called between loading a page and posting it back does not lose the page's
        ' fields.
        If Not Html.Contains("<form") Then Exit Sub
        Form.Clear()
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = Attr(m.Value, "name"), type As String = Attr(m.Value, "type")
            ' Buttons are left out so that only the control named by PostBack counts as clicked.
            If name = "" OrElse type = "button" OrElse type = "submit" Then Continue For
            ' An unchecked checkbox is not posted, as in a browser; the check is a plain search
            ' for the word in the tag.
            If type = "checkbox" AndAlso Not m.Value.Contains("checked") Then Continue For
            Form(name) = WebUtility.HtmlDecode(Attr(m.Value, "value"))
        Next
        ' The option marked selected wins, else the first option with a value; a select with
        ' neither posts an empty string.
        For Each m As Match In Regex.Matches(Html, "<select\b[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not selected.Success Then selected = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            Form(m.Groups(1).Value) = WebUtility.HtmlDecode(selected.Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            ' One leading line break is dropped, as HTML drops the newline right after a
            ' textarea's opening tag.
            Form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
    End Sub

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' The leading whitespace stops a search for name from matching the end of another
        ' attribute such as data-name; only double-quoted values are found, and a missing
        ' attribute gives an empty string.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    ''' <summary>The value attribute or text of the element with this id in the last page.</summary>
    Public Function Field(ByVal id As String) As String
        ' The first tag with this id wins and Nothing comes back when there is none; other
        ' elements than inputs give their text up to the next closing tag of the same element
        ' name.
        Dim m As Match = Regex.Match(Html, "<(\w+)\b[^>]*\sid=""" & id & """[^>]*>", RegexOptions.Singleline)
        If Not m.Success Then Return Nothing
        If m.Groups(1).Value = "input" Then Return WebUtility.HtmlDecode(Attr(m.Value, "value"))
        Dim text As Match = Regex.Match(Html.Substring(m.Index + m.Length), "^(.*?)</" & m.Groups(1).Value & ">", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(text.Groups(1).Value).Trim()
    End Function
End Class
