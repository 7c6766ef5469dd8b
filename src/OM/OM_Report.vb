Namespace OM_Reports
    ''' <summary>
    ''' Object manager of the report screens. Every call takes the page's XML message and answers
    ''' {status, message xml}; status "-1" is success.
    ''' </summary>
    Public Class OM_Report

        Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
        Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
        Private StrXmlCaption, StrXmlSchema As String

#Region "Properties"
        ''' <summary>The screen's captions: DETAIL/Table rows of PageCtlName and PageCtlCaption.</summary>
        Public Property ScrXmlCaption() As String
            Get
                Return StrXmlCaption
            End Get
            Set(ByVal Value As String)
                StrXmlCaption = Value
            End Set
        End Property

        ''' <summary>The schema of the screen's DETAIL data set.</summary>
        Public Property ScrXmlSchema() As String
            Get
                Return StrXmlSchema
            End Get
            Set(ByVal Value As String)
                StrXmlSchema = Value
            End Set
        End Property
#End Region

#Region "Page calls"
        ''' <summary>The list items of a purpose as DataSet XML: first column the text, second the value.</summary>
        Public Function FnRtnListItem(ByVal StrPurpose As String, ByVal StrXml As String) As String
            Try
                Return ObjWELNONO.FnGetDataSet("SELECT ITEMTEXT, ITEMVALUE FROM LISTITEM WHERE PURPOSE = @p0 ORDER BY SEQ", StrPurpose).GetXml()
            Catch
                Throw
            End Try
        End Function

        ''' <summary>Page init: fills the operating branch with the signed-in branch.</summary>
        Public Function FnInitPage(ByVal StrXml As String, ByVal blnOverride As Boolean) As String()
            Dim ColnEntVar() As Collection
            Dim dsFlds As DataSet
            Dim StrErrMsg As String
            Try
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErrMsg, StrXmlSchema)
                dsFlds.Tables("TBLCONTROL").Rows(0)("OprBrID") = FnEntValue(ColnEntVar, "evBrId")
                Return New String() {"-1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)}
            Catch
                Throw
            End Try
        End Function

        Public Function FnSetToDB(ByVal StrXml As String, ByVal blnOverride As Boolean) As String()
            Throw New NotImplementedException("Execute: issue 3")
        End Function

        Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal StrCtlName As String, ByVal StrEventName As String, ByVal blnOverride As Boolean) As String()
            Throw New NotImplementedException("Branch lookup: issue 4")
        End Function

        Public Function FnSetToDBAutoExcel(ByVal StrXml As String, ByVal blnOverride As Boolean) As String()
            Throw New NotImplementedException("Export: issue 4")
        End Function
#End Region

#Region "Helpers"
        Private Function FnEntValue(ByVal ColnEntVar() As Collection, ByVal StrName As String) As String
            For Each ColnVar As Collection In ColnEntVar
                If ColnVar("NAME") = StrName Then Return ColnVar("INNERTEXT")
            Next
            Return ""
        End Function
#End Region

    End Class
End Namespace
