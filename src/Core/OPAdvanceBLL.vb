Imports System.Globalization

Namespace Cylaza.Mediware.CAS.Core
    Public Class OPAdvanceBLL
        Public Function GetAdvDate() As String
            ' The invariant culture keeps the digits and AM/PM fixed whatever the server's
            ' culture, so SaveAdvanceEntry's ParseExact can read the text back.
            Return DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The month (1 to 12) in which the hospital's financial year starts.</summary>
        Public Function GetHON_FMONTH() As Integer
            ' A missing hospital row gives Nothing, and CInt turns that into 0, which lies outside
            ' 1 to 12.
            Return CInt(Db.Scalar("SELECT hon_fmonth FROM hospital WHERE ho_code = @p0", Db.SessionHoCode()))
        End Function
    End Class
End Namespace
