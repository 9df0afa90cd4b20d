Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class HospitalBLL
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim list As New List(Of HospitalDto)
            ' This gives one item per hospital in ho_code order, so the first item is the
            ' lowest-coded hospital. A NULL hon_decimal makes CInt throw.
            For Each row As DataRow In Db.Table("SELECT hon_decimal FROM hospital ORDER BY ho_code").Rows
                list.Add(New HospitalDto With {.HospitalDecimal = CInt(row("hon_decimal"))})
            Next
            Return list
        End Function
    End Class
End Namespace
