' Stand-in for the hospital program's sign-in page, where GenFunction.CheckSession sends a browser
' with no signed-in user. It checks no password: it takes user code, user name, hospital code and
' counter from its form (or the query string), puts them in the session and goes back.
Public Class SignIn
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim request As HttpRequest = context.Request
        Dim returnUrl As String = request("ReturnUrl")
        If String.IsNullOrEmpty(returnUrl) Then returnUrl = "~/IP/IPAdvance.aspx"
        If Not String.IsNullOrEmpty(request("UserCode")) Then
            context.Session("UserCode") = request("UserCode")
            context.Session("UserName") = request("UserName")
            context.Session("HoCode") = request("HoCode")
            context.Session("IpCounter") = request("IpCounter")
            context.Response.Redirect(returnUrl)
            Exit Sub
        End If
        Dim e As Func(Of String, String) = AddressOf HttpUtility.HtmlAttributeEncode
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><h3>Sign in</h3>" &
            "<form method=""post"" action=""Login.aspx?ReturnUrl=" & e(HttpUtility.UrlEncode(returnUrl)) & """>" &
            "<p>User code <input name=""UserCode"" value=""U01"" /></p>" &
            "<p>User name <input name=""UserName"" value=""cashier"" /></p>" &
            "<p>Hospital code <input name=""HoCode"" value=""01"" /></p>" &
            "<p>IP counter <input name=""IpCounter"" value=""1"" /></p>" &
            "<p><input type=""submit"" id=""btnSignIn"" value=""Sign in"" /></p></form></body></html>")
    End Sub
End Class
