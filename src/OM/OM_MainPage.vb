''' <summary>Object manager of the main menu page: the menu items of a job role, and the menus above a screen.</summary>
Public Class OM_MainPage

    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO

    ''' <summary>A menu row: MId, ScrId, MenuPath, AccessRights (of the job role, @p0; NULL when it lacks the item), link, MnuType, MnuName, ScrAcronym, ScrType.</summary>
    Private Const StrMenuRow As String = "SELECT P.MNUID AS MId, P.SCRID AS ScrId, P.MENUPATH AS MenuPath, R.ACCESSRIGHTS AS AccessRights, P.LINK AS link, P.MNUTYPE AS MnuType, " & _
                                         "P.MNUNAME AS MnuName, P.ACRONYM AS ScrAcronym, P.SCRTYPE AS ScrType FROM MENU P LEFT JOIN MENURIGHTS R ON R.MNUID = P.MNUID AND R.JOBROLE = @p0 "

    ''' <summary>The items of a menu (the top menu when none is given) that the job role holds.</summary>
    Public Function FnGetMenuItems(ByVal StrMnuId As String, ByVal StrJobRole As String) As DataSet
        Try
            Return ObjWELNONO.FnGetDataSet(StrMenuRow & "WHERE R.JOBROLE IS NOT NULL AND P.PARENTID = COALESCE(NULLIF(@p1, ''), (SELECT MNUID FROM MENU WHERE PARENTID IS NULL)) ORDER BY P.SEQ", StrJobRole, StrMnuId)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>The screen of an acronym, when the job role holds it.</summary>
    Public Function FnGetScreenByAcronym(ByVal StrAcronym As String, ByVal StrJobRole As String) As DataSet
        Try
            Return ObjWELNONO.FnGetDataSet(StrMenuRow & "WHERE R.JOBROLE IS NOT NULL AND P.ACRONYM = @p1", StrJobRole, StrAcronym)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>The URL that opens a screen's menu row: link?ACR=&amp;MID=&amp;SCR=&amp;MPT=.</summary>
    Public Function FnScreenUrl(ByVal drMenu As DataRow) As String
        Return drMenu("link") & "?ACR=" & System.Web.HttpUtility.UrlEncode(drMenu("AccessRights")) & "&MID=" & System.Web.HttpUtility.UrlEncode(drMenu("MId")) & _
               "&SCR=" & System.Web.HttpUtility.UrlEncode(drMenu("ScrId")) & "&MPT=" & System.Web.HttpUtility.UrlEncode(drMenu("MenuPath"))
    End Function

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
