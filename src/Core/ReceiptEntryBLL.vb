Namespace Cylaza.Mediware.CAS.Core
    Public Class ReceiptEntryBLL
        ''' <summary>"Y" when the hospital closes cash per user, "N" per counter.</summary>
        Public Function Getcashclosehospital(ByVal hoCode As String) As String
            Return Db.Text("SELECT hoc_cashcloseuser FROM hospital WHERE ho_code = @p0", hoCode)
        End Function
    End Class
End Namespace
