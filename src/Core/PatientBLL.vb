Namespace Cylaza.Mediware.CAS.Core
    Public Class PatientBLL
        ''' <summary>The typed number as the patient table holds it (case aside); the trimmed text when unknown.</summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            Dim stored As String = Db.Text("SELECT pt_no FROM patient WHERE pt_no = @p0 COLLATE NOCASE", ptNo.Trim())
            Return If(stored = "", ptNo.Trim(), stored)
        End Function
    End Class
End Namespace
