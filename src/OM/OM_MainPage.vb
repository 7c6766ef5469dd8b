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

    ''' <summary>A menu row as the screens read it: MId, ScrId, MenuPath, AccessRights (of the job role, @p0), link, MnuType.</summary>
    Private Const StrMenuRow As String = "SELECT P.MNUID AS MId, P.SCRID AS ScrId, P.MENUPATH AS MenuPath, COALESCE(R.ACCESSRIGHTS, '') AS AccessRights, P.LINK AS link, P.MNUTYPE AS MnuType " & _
                                         "FROM MENU P LEFT JOIN MENURIGHTS R ON R.MNUID = P.MNUID AND R.JOBROLE = @p0 "

    ''' <summary>The menu row above menu item StrMnuId.</summary>
    Public Function FnGetUpMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Try
            Return ObjWELNONO.FnGetDataSet(StrMenuRow & "WHERE P.MNUID = (SELECT PARENTID FROM MENU WHERE MNUID = @p1)", StrJobRole, StrMnuId)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>The top menu row.</summary>
    Public Function FnGetTopMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Try
            Return ObjWELNONO.FnGetDataSet(StrMenuRow & "WHERE P.PARENTID IS NULL", StrJobRole)
        Catch
            Throw
        End Try
    End Function

End Class
