Namespace Global.WELNONOFRW.FRW.TTAuditTrail
    Public Class DAL_AuditTrial
        ''' <summary>Stores one audit row: what the user did on which menu item.</summary>
        Public Function FnCallFrmUIInsertAudit(ByVal StrUnqId As String, ByVal StrObjType As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDate As String, ByVal StrAction As String) As Integer
            Try
                ' AUDTIME is the server's current time as HH:mm:ss, bound to @p6. The date is
                ' stored exactly as the caller passes it, and the result is the number of inserted
                ' rows.
                Return New WELNONO.DAL_WELNONO.clsWELNONO().FnExecute("INSERT INTO AUDITTRAIL (UNQID, OBJTYPE, USRID, MNUID, AUDDATE, ACTION, AUDTIME) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", _
                                                                      StrUnqId, StrObjType, StrUsrId, StrMnuId, StrDate, StrAction, Now.ToString("HH:mm:ss"))
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
