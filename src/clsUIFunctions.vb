''' <summary>UI helpers shared by the screens.</summary>
Public Class clsUIFunctions

    ''' <summary>The separator of a purpose: for "GetIt", between the acronym, the mode and the key values.</summary>
    Public Function FnGetDelimiter(ByVal StrPurpose As String) As String
        Try
            Select Case StrPurpose
                Case "GetIt"
                    Return ";"
                Case Else
                    Return "|"
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' GetIt: StrGetIt is a screen's acronym, then optionally a mode and key values, split by FnGetDelimiter("GetIt").
    ''' Nothing for an unknown acronym or one the job role lacks; else the screen's menu item, where PageType is the URL
    ''' to redirect to, or a script opening it in a new window when there is more than the acronym and ScrType is EV or N.
    ''' </summary>
    Public Function FnGetItCommon(ByVal StrGetIt As String, ByVal StrCurScrId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As Collection
        Dim StrSep As String = FnGetDelimiter("GetIt")
        Dim ArrParts() As String = Split(StrGetIt, StrSep)
        Dim dsMenu As DataSet
        Dim drMenu As DataRow
        Dim ColnGetIt As New Collection
        Dim StrUrl As String
        Dim ObjOmMgr As New OM_MainPage
        Try
            dsMenu = ObjOmMgr.FnGetScreenByAcronym(ArrParts(0).Trim, StrJobRole)
            If dsMenu.Tables(0).Rows.Count = 0 Then Return Nothing
            drMenu = dsMenu.Tables(0).Rows(0)
            StrUrl = ObjOmMgr.FnScreenUrl(drMenu)
            ColnGetIt.Add(-1, "HasValues")
            ColnGetIt.Add(drMenu("MId"), "MnuId")
            ColnGetIt.Add(drMenu("ScrId"), "ScreenId")
            ColnGetIt.Add(drMenu("MenuPath"), "MenuPath")
            ColnGetIt.Add(drMenu("AccessRights"), "AccessRights")
            ColnGetIt.Add(drMenu("ScrAcronym"), "ScrAcronym")
            ColnGetIt.Add(drMenu("ScrType"), "ScrType")
            ColnGetIt.Add(If(ArrParts.Length > 1, ArrParts(1).Trim, ""), "Mode")
            ColnGetIt.Add(String.Join(StrSep, ArrParts.Skip(2)), "KeyFields")
            ColnGetIt.Add(ArrParts.Length, "SplitLength")
            If ArrParts.Length > 1 AndAlso (drMenu("ScrType") = "EV" OrElse drMenu("ScrType") = "N") Then
                ColnGetIt.Add("<script language='javascript'>window.open('" & StrUrl & "','GetIt')</script>", "PageType")
            Else
                ColnGetIt.Add(StrUrl, "PageType")
            End If
            Return ColnGetIt
        Catch
            Throw
        End Try
    End Function

End Class
