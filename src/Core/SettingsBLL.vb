Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class SettingsBLL
        Public Function GetHospitalSettings() As HospitalSettingsDto
            ' This always returns a new, empty object; nothing is read from the database.
            Return New HospitalSettingsDto()
        End Function
    End Class
End Namespace
