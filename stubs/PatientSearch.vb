Imports Mono.Data.Sqlite

' Stand-in for the hospital program's in-patient search (../IP/IPPatientSearch.aspx, where the
' advance screen's Search button goes): lists the admitted patients whose number or name matches
' what was typed, each linking back to the advance screen with from=Patientsearch&ptno=...
Public Class PatientSearch
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' IsReusable is True here, so one instance can serve many requests. An ASP.NET Page, by
    ''' contrast, reports false and is created anew for each request.
    ''' </summary>
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim request As HttpRequest = context.Request
        Dim text As String = If(request("q"), "").Trim()
        Dim back As String = "IPAdvance.aspx?from=Patientsearch" & If(request("CallFrom") = "PB", "&CallFrom=PB", "") & "&ptno="
        Dim html As New System.Text.StringBuilder("<!DOCTYPE html><html><head><title>Patient search</title></head><body><h3>In-patient search</h3>" &
            "<form method=""get""><input type=""hidden"" name=""from"" value=""advance"" />" &
            "<input type=""hidden"" name=""CallFrom"" value=""" & HttpUtility.HtmlAttributeEncode(request("CallFrom")) & """ />" &
            "<input type=""hidden"" name=""HoCode"" value=""" & HttpUtility.HtmlAttributeEncode(request("HoCode")) & """ />" &
            "Patient number or name <input name=""q"" value=""" & HttpUtility.HtmlAttributeEncode(text) & """ /> <input type=""submit"" value=""Search"" /></form><table id=""patients"">")
        Using con As New SqliteConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            con.Open()
            Dim cmd As New SqliteCommand("SELECT p.pt_no, p.ptc_ptname, a.ip_no, a.rmc_alias, a.bdc_no FROM patient p JOIN ip_admission a ON a.pt_no = p.pt_no " &
                "WHERE a.dmc_slno IS NULL AND a.ho_code = @ho AND (p.pt_no LIKE @q OR p.ptc_ptname LIKE @q) ORDER BY p.ptc_ptname", con)
            cmd.Parameters.AddWithValue("@ho", If(request("HoCode"), context.Session("HoCode")))
            cmd.Parameters.AddWithValue("@q", "%" & text & "%")
            Using reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    html.Append("<tr><td><a href=""" & HttpUtility.HtmlAttributeEncode(back & HttpUtility.UrlEncode(reader.GetString(0))) & """>" &
                                HttpUtility.HtmlEncode(reader.GetString(0)) & "</a></td><td>" & HttpUtility.HtmlEncode(reader.GetString(1)) & "</td><td>" &
                                HttpUtility.HtmlEncode(reader.GetString(2)) & "</td><td>" & HttpUtility.HtmlEncode(reader("rmc_alias").ToString() & " / " & reader("bdc_no").ToString()) & "</td></tr>")
                End While
            End Using
        End Using
        context.Response.Write(html.Append("</table></body></html>").ToString())
    End Sub
End Class
