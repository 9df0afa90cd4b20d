Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalDto
        ''' <summary>How many decimals amounts are shown and rounded with.</summary>
        Public Property HospitalDecimal As Integer
    End Class

    Public Class HospitalSettingsDto
    End Class

    ''' <summary>Filter for HospitalBLL.Retrieve; an empty one takes every hospital.</summary>
    Public Class Criteria
    End Class
End Namespace
