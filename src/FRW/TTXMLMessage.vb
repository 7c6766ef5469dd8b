Imports System.Xml

Namespace Global.WELNONOFRW.FRW.TTXMLMessage
    ''' <summary>
    ''' The message between a page and its object manager:
    ''' &lt;MESSAGE&gt;&lt;ENTITY&gt;&lt;VAR NAME="..."&gt;value&lt;/VAR&gt;...&lt;/ENTITY&gt;&lt;DETAIL&gt;...&lt;/DETAIL&gt;&lt;ERRMSG&gt;...&lt;/ERRMSG&gt;&lt;/MESSAGE&gt;
    ''' </summary>
    Public Class clsXMLMessage

        ''' <summary>One message holding the entity variables (NAME/INNERTEXT pairs), the DETAIL data set and the ERRMSG block.</summary>
        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Dim XDoc As New XmlDocument
            Dim XEntity, XVar As XmlElement
            Try
                ' Starts from an empty ENTITY, so the entity variables always come before DETAIL
                ' and ERRMSG.
                XDoc.LoadXml("<MESSAGE><ENTITY/></MESSAGE>")
                XEntity = XDoc.DocumentElement("ENTITY")
                If ColnEntVar IsNot Nothing Then
                    For Each ColnVar As Collection In ColnEntVar
                        XVar = XDoc.CreateElement("VAR")
                        ' Each Collection must hold the keys NAME and INNERTEXT, the same keys
                        ' FuncGetXMLString builds.
                        XVar.SetAttribute("NAME", CType(ColnVar("NAME"), String))
                        XVar.InnerText = CType(ColnVar("INNERTEXT"), String)
                        XEntity.AppendChild(XVar)
                    Next
                End If
                ' The DataSet's XML root becomes the element after ENTITY. FuncGetXMLString finds
                ' it only when the data set is named DETAIL.
                If dsFlds IsNot Nothing Then XDoc.DocumentElement.AppendChild(FnImport(XDoc, dsFlds.GetXml()))
                ' StrErrMsg has to be a single well-formed element, normally the ERRMSG block
                ' returned by FuncGetXMLString.
                If StrErrMsg <> "" Then XDoc.DocumentElement.AppendChild(FnImport(XDoc, StrErrMsg))
                Return XDoc.OuterXml
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Reads a message back: entity values into ColnEntVar by name (made when it is Nothing),
        ''' DETAIL into dsFlds (read with StrDetXmlSchema), the ERRMSG block into StrRtnErrMsg.
        ''' </summary>
        Public Function FuncGetXMLString(ByVal StrXml As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, ByRef StrRtnErrMsg As String, ByVal StrDetXmlSchema As String) As Boolean
            Dim XDoc As New XmlDocument
            Dim XNode As XmlNode
            Dim StrName As String
            Dim IntCnt As Integer
            Try
                XDoc.LoadXml(StrXml)
                For Each XVar As XmlElement In XDoc.SelectNodes("MESSAGE/ENTITY/VAR")
                    StrName = XVar.GetAttribute("NAME")
                    ' An empty array lets the name search below run zero times, so the first name
                    ' is appended at index 0.
                    If ColnEntVar Is Nothing Then ReDim ColnEntVar(-1)
                    ' After the loop, IntCnt is the index of the matching name, or one past the
                    ' end when nothing matches.
                    For IntCnt = 0 To UBound(ColnEntVar)
                        If ColnEntVar(IntCnt)("NAME") = StrName Then Exit For
                    Next
                    ' Example: with existing names A and B, an incoming B replaces the text at
                    ' index 1, while an incoming C grows the array to index 2.
                    If IntCnt > UBound(ColnEntVar) Then
                        ReDim Preserve ColnEntVar(IntCnt)
                        ColnEntVar(IntCnt) = New Collection
                        ColnEntVar(IntCnt).Add(StrName, "NAME")
                    Else
                        ' Removing the old entry first lets the Add below reuse the INNERTEXT key,
                        ' which Collection.Add rejects when it already exists.
                        ColnEntVar(IntCnt).Remove("INNERTEXT")
                    End If
                    ColnEntVar(IntCnt).Add(XVar.InnerText, "INNERTEXT")
                Next
                XNode = XDoc.SelectSingleNode("MESSAGE/DETAIL")
                If XNode IsNot Nothing Then
                    ' DETAIL's outer XML is read so that DETAIL becomes the data set root. Without
                    ' a DETAIL element, dsFlds keeps whatever the caller passed.
                    dsFlds = New WELNONOFRW.FRW.TTDeveloper.StrManip().FnXMLToDS(XNode.OuterXml, StrDetXmlSchema)
                End If
                XNode = XDoc.SelectSingleNode("MESSAGE/ERRMSG")
                ' Without ERRMSG an empty block is returned, so callers can always load the result
                ' as XML.
                If XNode IsNot Nothing Then StrRtnErrMsg = XNode.OuterXml Else StrRtnErrMsg = "<ERRMSG></ERRMSG>"
                Return True
            Catch
                Throw
            End Try
        End Function

        Private Function FnImport(ByVal XDoc As XmlDocument, ByVal StrXml As String) As XmlNode
            Dim XPart As New XmlDocument
            ' The part is parsed in its own document and deep-copied by ImportNode, because a node
            ' from another document cannot be appended directly.
            XPart.LoadXml(StrXml)
            Return XDoc.ImportNode(XPart.DocumentElement, True)
        End Function

    End Class
End Namespace
