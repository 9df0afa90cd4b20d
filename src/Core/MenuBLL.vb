Namespace Cylaza.Mediware.CAS.Core
    Public Class MenuBLL
        ''' <summary>The rights (CMENU_UNIQUEID) of the user in that hospital and module.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleName As String, ByVal type As String, ByVal extra As String) As DataTable
            ' userName, type and extra are not used; only hospital, user code and module filter
            ' the rights. No rows means no rights.
            Return Db.Table("SELECT cmenu_uniqueid AS CMENU_UNIQUEID FROM user_menu WHERE ho_code = @p0 AND us_code = @p1 AND module = @p2",
                            hoCode, userCode, moduleName)
        End Function
    End Class
End Namespace
