Namespace SAM
    Public Class ClsSecurity
        ''' <summary>
        ''' {"-1", ""} when the job role holds the menu item; else {"1", ERRMSG with the message}.
        ''' </summary>
        Public Function FuncisMnuValid(ByVal StrUnqId As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDateTime As String, _
                                       ByVal StrBrId As String, ByVal StrJobRole As String, ByVal StrErrMsg As String) As String()
            Dim dsRights As DataSet
            Dim XDoc As New Xml.XmlDocument
            Try
                dsRights = New DAL_WELNONO.clsWELNONO().FnGetDataSet("SELECT MNUID FROM MENURIGHTS WHERE JOBROLE = @p0 AND MNUID = @p1", StrJobRole, StrMnuId)
                If dsRights.Tables(0).Rows.Count > 0 Then Return New String() {"-1", ""}
                XDoc.LoadXml(StrErrMsg)
                XDoc.DocumentElement.AppendChild(XDoc.CreateElement("VALIDATIONS")).AppendChild(XDoc.CreateElement("MSG")).InnerText = _
                    "Job role " & StrJobRole & " has no rights on menu item " & StrMnuId
                Return New String() {"1", XDoc.OuterXml}
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sign-in: the user's row with the branch, company and product values the screens show,
        ''' or no row when the user id and password do not match.
        ''' </summary>
        Public Function FuncLogin(ByVal StrUsrId As String, ByVal StrPassword As String) As DataSet
            Try
                Return New DAL_WELNONO.clsWELNONO().FnGetDataSet("SELECT U.USRID, U.JOBROLE, U.LANGID, B.BRID, B.BRNAME, B.BNKNAME, B.CYID, B.DEFLANGID, B.BUSNSDT, C.CMPNAME, C.PRDDESC " & _
                                                                 "FROM USERS U JOIN BRANCH B ON B.BRID = U.BRID CROSS JOIN COMPANY C WHERE U.USRID = @p0 AND U.PASSWORD = @p1", StrUsrId, StrPassword)
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
