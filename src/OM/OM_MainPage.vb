''' <summary>Object manager of the main menu page: the menu items of a job role, and the menus above a screen.</summary>
Public Class OM_MainPage

    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO

    ''' <summary>The items of a menu (the top menu when none is given) that the job role holds: MId, ScrId, MenuPath, AccessRights, link, MnuType.</summary>
    Public Function FnGetMenuItems(ByVal StrMnuId As String, ByVal StrJobRole As String) As DataSet
        Try
            Return ObjWELNONO.FnGetDataSet("SELECT M.MNUID AS MId, M.SCRID AS ScrId, M.MENUPATH AS MenuPath, R.ACCESSRIGHTS AS AccessRights, M.LINK AS link, M.MNUTYPE AS MnuType, M.MNUNAME AS MnuName " & _
                                           "FROM MENU M JOIN MENURIGHTS R ON R.MNUID = M.MNUID WHERE M.PARENTID = COALESCE(NULLIF(@p0, ''), (SELECT MNUID FROM MENU WHERE PARENTID IS NULL)) AND R.JOBROLE = @p1 ORDER BY M.SEQ", StrMnuId, StrJobRole)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUpMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Throw New NotImplementedException("Parent menu: issue 5")
    End Function

    Public Function FnGetTopMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Throw New NotImplementedException("Top menu: issue 5")
    End Function

End Class
