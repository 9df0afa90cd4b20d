Imports Cylaza.Mediware.CAS.Core

' Stand-in for the hospital program's advance print page (../IP/PrintAdvance.aspx, where the
' advance screen's Print button goes): shows the receipt of advance "arslno" from the database.
Public Class PrintAdvance
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' IsReusable is True here, letting one instance serve many requests. An ASP.NET Page reports
    ''' false and gets a new instance per request.
    ''' </summary>
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim dt As DataTable = New IPAdmissionBLL().AdvanceDetails(context.Request("arslno"))
        Dim html As New System.Text.StringBuilder("<!DOCTYPE html><html><head><title>Advance receipt</title></head><body>")
        If dt.Rows.Count = 0 Then
            html.Append("<p id=""receipt"">No such advance.</p>")
        Else
            Dim r As DataRow = dt.Rows(0)
            html.Append("<h3>Advance receipt</h3><table id=""receipt"">")
            For Each item As String() In {New String() {"Advance No", "AR_no"}, New String() {"Date", "ARD_DATE"},
                                          New String() {"Patient No", "PT_NO"}, New String() {"Name", "PTC_PTNAME"},
                                          New String() {"IP No", "IP_NO"}, New String() {"Cash", "arn_cash"},
                                          New String() {"Cheque/DD", "arn_cheque"}, New String() {"Card", "ARN_CARD"},
                                          New String() {"Bank transfer", "arN_NEFT"}, New String() {"Total", "ARN_AMOUNT"},
                                          New String() {"Description", "ARC_DESCRIPTION"}}
                html.Append("<tr><th align=""left"">" & item(0) & "</th><td>" & HttpUtility.HtmlEncode(r(item(1)).ToString()) & "</td></tr>")
            Next
            html.Append("</table>")
            If r("ARC_CANCEL").ToString() = "C" Then html.Append("<p>Cancelled</p>")
        End If
        html.Append("<p><a href=""javascript:history.back()"">Back</a></p></body></html>")
        context.Response.Write(html.ToString())
    End Sub
End Class
