Namespace Global.WELNONOFRW.FRW.TTDeveloper
    ''' <summary>String and resource helpers of the framework.</summary>
    Public Class StrManip

        ''' <summary>Reads an XML string into a DataSet; StrSchema, when given, is read first.</summary>
        Public Function FnXMLToDS(ByVal StrXml As String, ByVal StrSchema As String) As DataSet
            Dim dsResult As New DataSet
            Try
                If StrSchema <> "" Then dsResult.ReadXmlSchema(New IO.StringReader(StrSchema))
                If StrXml <> "" Then dsResult.ReadXml(New IO.StringReader(StrXml))
                Return dsResult
            Catch
                Throw
            End Try
        End Function

        ''' <summary>The text stored for a resource key, language and type, or Nothing when there is none.</summary>
        Public Function FNReadResource(ByVal StrKey As String, ByVal StrLang As String, ByVal StrType As String) As String
            Dim dsRes As DataSet
            Try
                dsRes = New WELNONO.DAL_WELNONO.clsWELNONO().FnGetDataSet("SELECT RESVALUE FROM RESOURCES WHERE RESKEY = @p0 AND LANGID = @p1 AND RESTYPE = @p2", StrKey, StrLang, StrType)
                If dsRes.Tables(0).Rows.Count = 0 Then Return Nothing
                Return CType(dsRes.Tables(0).Rows(0)("RESVALUE"), String)
            Catch
                Throw
            End Try
        End Function

    End Class
End Namespace
