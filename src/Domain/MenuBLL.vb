Namespace Cylaza.Mediware.CAS.Domain
    Public Class MenuBLL
        'The menus of a module that the user has rights to, ordered by group
        Public Function GetUserMenuData(ByVal sHoCode As String, ByVal sUserCode As String, ByVal sUserName As String, ByVal sModule As String, ByVal sMenuType As String, ByVal sFilter As String) As DataTable
            Return DBHelper.GetDataTable("SELECT g.menugroupid, g.menugroup, m.menuid, m.menuname, m.menuurl FROM usermenu u JOIN menu m ON m.menuid = u.menuid JOIN menugroup g ON g.menugroupid = m.menugroupid" &
                " WHERE u.hocode = @p0 AND u.usercode = @p1 AND m.modulecode = @p2 ORDER BY g.menugroupid, m.menuid", sHoCode, sUserCode, sModule)
        End Function
    End Class
End Namespace
