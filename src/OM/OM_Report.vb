Imports System.Xml

Namespace OM_Reports
    ''' <summary>
    ''' Object manager of the report screens. Every call takes the page's XML message and answers
    ''' {status, message xml}; status "-1" is success.
    ''' </summary>
    Public Class OM_Report

        ''' <summary>
        ''' Every data call on it opens and closes its own connection.
        ''' </summary>
        Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
        ''' <summary>
        ''' The page calls that take a message read it with this object first and build their answer
        ''' with it last.
        ''' </summary>
        Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
        ''' <summary>
        ''' Both are set through the properties before a page call. StrXmlSchema is used when
        ''' reading DETAIL. StrXmlCaption is loaded by FnCaption whenever a message or report line
        ''' needs a field caption, so it must hold a DETAIL document by then.
        ''' </summary>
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
                ' The answer is the DataSet's XML with one table, ordered by SEQ; an unknown
                ' purpose gives no rows.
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
                ' Fills ColnEntVar, dsFlds and StrErrMsg by reference. The next line needs DETAIL
                ' to carry a TBLCONTROL row.
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErrMsg, StrXmlSchema)
                ' When evBrId is absent, FnEntValue gives an empty string, which FnReportData
                ' later treats as no operating branch.
                dsFlds.Tables("TBLCONTROL").Rows(0)("OprBrID") = FnEntValue(ColnEntVar, "evBrId")
                ' Answers success with the same entity variables, the updated DETAIL and the
                ' ERRMSG block passed through unchanged.
                Return New String() {"-1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)}
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Checks the conditions; unless blnOverride, warns (yes/no) when the period runs past the branch's
        ''' business date; else runs the report, writes it where the site serves it and puts its URL in TBLCONTROLDEF.URL.
        ''' </summary>
        Public Function FnSetToDB(ByVal StrXml As String, ByVal blnOverride As Boolean) As String()
            Dim ColnEntVar() As Collection
            Dim dsFlds As DataSet
            Dim StrErrMsg As String
            Dim XErr As XmlDocument
            Dim dtReport As DataTable
            Dim drDef, drBranch As DataRow
            Try
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErrMsg, StrXmlSchema)
                ' Turns the ERRMSG block into a document so the checks can add VALIDATIONS,
                ' WARNINGS and MSGBOXSET nodes to it in place.
                XErr = FnErrDoc(StrErrMsg)
                ' drDef and drBranch come back by reference; drDef is set only when rows come
                ' back.
                dtReport = FnReportData(ColnEntVar, dsFlds, blnOverride, XErr, drDef, drBranch)
                ' Nothing means a failed check or a pending warning. Status 1 then returns the
                ' messages with the page data untouched.
                If dtReport Is Nothing Then Return New String() {"1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, FnErrText(XErr))}
                ' Only the first TBLCONTROLDEF row gets the link, and the report file is written
                ' before the answer is built.
                dsFlds.Tables("TBLCONTROLDEF").Rows(0)("URL") = FnWriteReport(dtReport, drDef, drBranch, dsFlds.Tables("TBLCONTROL"))
                ' Status is -1 even when the report has no rows; the written page then shows only
                ' its headings.
                Return New String() {"-1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, FnErrText(XErr))}
            Catch
                Throw
            End Try
        End Function

        ''' <summary>UI events; btnHidden ServerClick looks up the branch: DBrID gets its name, an unknown one a VALIDATIONS message.</summary>
        Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal StrCtlName As String, ByVal StrEventName As String, ByVal blnOverride As Boolean) As String()
            Dim ColnEntVar() As Collection
            Dim dsFlds As DataSet
            Dim StrErrMsg, StrBrId As String
            Dim XErr As XmlDocument
            Dim dsBranch As DataSet
            Dim drCtl As DataRow
            Try
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErrMsg, StrXmlSchema)
                XErr = FnErrDoc(StrErrMsg)
                ' Only the first TBLCONTROL row is read, and the lookup runs only on screens whose
                ' control table has DBrID.
                drCtl = dsFlds.Tables("TBLCONTROL").Rows(0)
                If StrCtlName = "btnHidden" AndAlso StrEventName = "ServerClick" AndAlso drCtl.Table.Columns.Contains("DBrID") Then
                    ' BrID comes back trimmed, and empty when the column is missing or null.
                    StrBrId = FnCtlValue(drCtl, "BrID")
                    dsBranch = ObjWELNONO.FnGetDataSet("SELECT BRNAME FROM BRANCH WHERE BRID = @p0", StrBrId)
                    ' Cleared before the lookup so a name from an earlier branch never stays next
                    ' to a new or unknown id.
                    drCtl("DBrID") = ""
                    ' An empty BrID matches no row and takes neither branch, so the name is simply
                    ' cleared and the status is -1. A non-empty unknown id adds a message and
                    ' answers status 1.
                    If dsBranch.Tables(0).Rows.Count > 0 Then
                        drCtl("DBrID") = dsBranch.Tables(0).Rows(0)("BRNAME")
                    ElseIf StrBrId <> "" Then
                        ProcAddMsg(XErr, "VALIDATIONS", FnCaption("BrID") & " " & StrBrId & " does not exist")
                        Return New String() {"1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, FnErrText(XErr))}
                    End If
                End If
                ' Any other control or event returns the message unchanged, apart from the ERRMSG
                ' text cleanup done by FnErrText.
                Return New String() {"-1", objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, FnErrText(XErr))}
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Export: the chosen report's rows with the columns BRNAMETITLE, RPTTITLE and RPTAUTOFORMAT as DataSet XML, status "CSV"
        ''' for a CSV report, "-1" for the other formats; else (conditions, warning, no rows) another status and the ERRMSG block.
        ''' </summary>
        Public Function FnSetToDBAutoExcel(ByVal StrXml As String, ByVal blnOverride As Boolean) As String()
            Dim ColnEntVar() As Collection
            Dim dsFlds As DataSet
            Dim StrErrMsg As String
            Dim XErr As XmlDocument
            Dim dtReport As DataTable
            Dim drDef, drBranch As DataRow
            Try
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErrMsg, StrXmlSchema)
                XErr = FnErrDoc(StrErrMsg)
                ' Runs the same checks and query as FnSetToDB, but writes nothing to disk.
                dtReport = FnReportData(ColnEntVar, dsFlds, blnOverride, XErr, drDef, drBranch)
                ' An empty result becomes a PROCESS message so the caller sees why nothing is
                ' exported.
                If dtReport IsNot Nothing AndAlso dtReport.Rows.Count = 0 Then ProcAddMsg(XErr, "PROCESS", "No rows for the conditions given")
                ' Unlike the other calls, the failure answer carries only the ERRMSG text, not the
                ' whole message.
                If dtReport Is Nothing OrElse dtReport.Rows.Count = 0 Then Return New String() {"1", FnErrText(XErr)}
                Dim ArrNames() As String = {"BRNAMETITLE", "RPTTITLE", "RPTAUTOFORMAT"}
                ' drBranch and drDef are set here because dtReport has rows. Example: branch name
                ' North with id 01 gives the title "North (01)".
                Dim ArrTitles() As Object = {drBranch("BRNAME") & " (" & drBranch("BRID") & ")", drDef("TITLE"), drDef("FORMAT")}
                For IntCol As Integer = 0 To ArrNames.Length - 1
                    ' Columns added without a type default to String, and every row gets the same
                    ' value, so each exported row repeats the three titles.
                    dtReport.Columns.Add(ArrNames(IntCol))
                    For Each drRow As DataRow In dtReport.Rows
                        drRow(ArrNames(IntCol)) = ArrTitles(IntCol)
                    Next
                Next
                ' dtReport is the first table of the DataSet that FnGetDataSet filled, so the XML
                ' covers that whole set. FORMAT CSV gives status CSV; any other format gives -1.
                Return New String() {IIf(drDef("FORMAT") = "CSV", "CSV", "-1"), dtReport.DataSet.GetXml()}
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Report"
        ''' <summary>
        ''' The report's rows for the conditions in TBLCONTROL, with its definition and branch; Nothing when a condition
        ''' fails (VALIDATIONS) or, without blnOverride, when the period runs past the business date (WARNINGS, yes/no).
        ''' </summary>
        Private Function FnReportData(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal blnOverride As Boolean, ByVal XErr As XmlDocument, _
                                      ByRef drDef As DataRow, ByRef drBranch As DataRow) As DataTable
            ' Only the first control row is used; every condition comes from its columns.
            Dim dtCtl As DataTable = dsFlds.Tables("TBLCONTROL")
            Dim drCtl As DataRow = dtCtl.Rows(0)
            Dim StrBrId, StrRptId, StrFrom, StrTo, StrAsOn As String
            Dim dsRows As DataSet
            Try
                StrBrId = FnCtlValue(drCtl, "BrID")
                ' With no BrID on the screen, the operating branch filled at page init is used.
                If StrBrId = "" Then StrBrId = FnCtlValue(drCtl, "OprBrID")
                ' The query runs even for an empty id, which then finds no row; that case is
                ' reported as required rather than unknown.
                dsRows = ObjWELNONO.FnGetDataSet("SELECT BRID, BRNAME, BUSNSDT FROM BRANCH WHERE BRID = @p0", StrBrId)
                If StrBrId = "" Then
                    ProcAddMsg(XErr, "VALIDATIONS", FnCaption("BrID") & " is required")
                ElseIf dsRows.Tables(0).Rows.Count = 0 Then
                    ProcAddMsg(XErr, "VALIDATIONS", FnCaption("BrID") & " " & StrBrId & " does not exist")
                Else
                    ' drBranch is set only here. Passing the VALIDATIONS check below means this
                    ' line ran.
                    drBranch = dsRows.Tables(0).Rows(0)
                End If
                ' A screen with OptionType lets the user pick the report; otherwise the report id
                ' is the screen id taken from evScrId.
                If dtCtl.Columns.Contains("OptionType") Then
                    StrRptId = FnCtlValue(drCtl, "OptionType")
                    If StrRptId = "" Then ProcAddMsg(XErr, "VALIDATIONS", FnCaption("OptionType") & " is required")
                Else
                    StrRptId = FnEntValue(ColnEntVar, "evScrId")
                End If
                ' FromMonth marks a month-period screen whose as-on date is the end of the to
                ' month; other screens use explicit dates.
                If dtCtl.Columns.Contains("FromMonth") Then
                    Call ProcCheckPeriod(drCtl, XErr, StrFrom, StrTo)
                    StrAsOn = StrTo
                Else
                    Call ProcCheckDates(drCtl, XErr, StrFrom, StrTo, StrAsOn)
                End If
                ' Any VALIDATIONS node stops here, including one already present in the incoming
                ' ERRMSG block. Messages from every check are collected first, so the page shows
                ' them together.
                If Not IsNothing(XErr.DocumentElement.SelectSingleNode("VALIDATIONS")) Then Return Nothing

                ' yyyy-MM-dd texts compare in date order, so a plain string test works. 9999-12-31
                ' marks an open end and never warns. Example: a to date on day 31 against a
                ' business date on day 15 of the same month warns. BUSNSDT must be in DateFormat,
                ' or FnIsoDate throws.
                If Not blnOverride AndAlso ((StrTo <> "9999-12-31" AndAlso StrTo > FnIsoDate(drBranch("BUSNSDT"))) OrElse (StrAsOn <> "9999-12-31" AndAlso StrAsOn > FnIsoDate(drBranch("BUSNSDT")))) Then
                    ProcAddMsg(XErr, "WARNINGS", "The period runs past the business date " & drBranch("BUSNSDT") & " of branch " & StrBrId & ". Run the report all the same?")
                    ' MSGBOXSET asks the page for a yes/no box with "no" as the default; a repeat
                    ' call with blnOverride True skips this check.
                    Dim XBox As XmlElement = XErr.DocumentElement.AppendChild(XErr.CreateElement("MSGBOXSET"))
                    XBox.AppendChild(XErr.CreateElement("BTNTYPE")).InnerText = "yesno"
                    XBox.AppendChild(XErr.CreateElement("DEFFOCUS")).InnerText = "no"
                    XBox.AppendChild(XErr.CreateElement("DEFEVENT")).InnerText = "no"
                    Return Nothing
                End If

                dsRows = ObjWELNONO.FnGetDataSet("SELECT RPTID, TITLE, FORMAT, SQLTEXT FROM REPORTDEF WHERE RPTID = @p0", StrRptId)
                ' A report id without a REPORTDEF row makes Rows(0) throw.
                drDef = dsRows.Tables(0).Rows(0)
                ' SQLTEXT receives @p0 branch, @p1 from, @p2 to, @p3 FromHeadCode, @p4 ToHeadCode,
                ' @p5 AcctID, @p6 PrdID and @p7 the as-on date. Dates are yyyy-MM-dd, and missing
                ' controls pass empty strings.
                Return ObjWELNONO.FnGetDataSet(drDef("SQLTEXT"), StrBrId, StrFrom, StrTo, FnCtlValue(drCtl, "FromHeadCode"), FnCtlValue(drCtl, "ToHeadCode"), _
                                               FnCtlValue(drCtl, "AcctID"), FnCtlValue(drCtl, "PrdID"), StrAsOn).Tables(0)
            Catch
                Throw
            End Try
        End Function

        ''' <summary>FAS conditions: months and four-digit years required, from period not after to period, from head code not after to head code.</summary>
        Private Sub ProcCheckPeriod(ByVal drCtl As DataRow, ByVal XErr As XmlDocument, ByRef StrFrom As String, ByRef StrTo As String)
            ' Cleared by any missing or malformed part, so the period is built only from four
            ' complete values.
            Dim blnComplete As Boolean = True
            For Each StrName As String In New String() {"FromMonth", "FromYear", "ToMonth", "ToYear"}
                If FnCtlValue(drCtl, StrName) = "" Then
                    ProcAddMsg(XErr, "VALIDATIONS", FnCaption(StrName) & " is required")
                    blnComplete = False
                ElseIf StrName.EndsWith("Year") AndAlso Not FnCtlValue(drCtl, StrName) Like "####" Then
                    ProcAddMsg(XErr, "VALIDATIONS", FnCaption(StrName) & " must be a year of four digits")
                    blnComplete = False
                End If
            Next
            If blnComplete Then
                ' Built from the year and month as typed, with day 01.
                StrFrom = FnCtlValue(drCtl, "FromYear") & "-" & FnCtlValue(drCtl, "FromMonth") & "-01"
                ' Last day of the to month: first day, plus one month, minus one day. Month 2 of a
                ' leap year gives day 29. A month outside 1 to 12 makes the DateTime constructor
                ' throw.
                StrTo = New DateTime(CInt(FnCtlValue(drCtl, "ToYear")), CInt(FnCtlValue(drCtl, "ToMonth")), 1).AddMonths(1).AddDays(-1).ToString("yyyy-MM-dd")
                ' Both values are compared as text.
                If StrFrom > StrTo Then ProcAddMsg(XErr, "VALIDATIONS", FnCaption("FromMonth") & " " & FnCaption("FromYear") & " must not be after " & FnCaption("ToMonth") & " " & FnCaption("ToYear"))
            End If
            ' Head codes are compared as text, and only when both are given; either one alone
            ' imposes no condition.
            If FnCtlValue(drCtl, "FromHeadCode") <> "" AndAlso FnCtlValue(drCtl, "ToHeadCode") <> "" AndAlso FnCtlValue(drCtl, "FromHeadCode") > FnCtlValue(drCtl, "ToHeadCode") Then
                ProcAddMsg(XErr, "VALIDATIONS", FnCaption("FromHeadCode") & " must not be after " & FnCaption("ToHeadCode"))
            End If
        End Sub

        ''' <summary>Date conditions: every date filled is valid in DateFormat, the from date not after the to date (yyyy-MM-dd; open ends '' and 9999-12-31).</summary>
        Private Sub ProcCheckDates(ByVal drCtl As DataRow, ByVal XErr As XmlDocument, ByRef StrFrom As String, ByRef StrTo As String, ByRef StrAsOn As String)
            ' Holds each date as yyyy-MM-dd, or empty when blank or invalid, so the later
            ' comparisons work on text.
            Dim DicDates As New Dictionary(Of String, String)
            Dim DtValue As DateTime
            For Each StrName As String In New String() {"FromDate", "ToDate", "AsOnDate"}
                If FnCtlValue(drCtl, StrName) = "" Then
                    DicDates(StrName) = ""
                ElseIf DateTime.TryParseExact(FnCtlValue(drCtl, StrName), Global_asax.DateFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DtValue) Then
                    DicDates(StrName) = DtValue.ToString("yyyy-MM-dd")
                Else
                    ProcAddMsg(XErr, "VALIDATIONS", FnCaption(StrName) & " must be a date in the format " & Global_asax.DateFormat)
                    ' An invalid date is reported and then treated as blank, so the steps below
                    ' still run.
                    DicDates(StrName) = ""
                End If
            Next
            StrFrom = DicDates("FromDate")
            ' Blank to and as-on dates become 9999-12-31, which sorts after any real date and is
            ' skipped by the business-date warning.
            StrTo = IIf(DicDates("ToDate") = "", "9999-12-31", DicDates("ToDate"))
            StrAsOn = IIf(DicDates("AsOnDate") = "", "9999-12-31", DicDates("AsOnDate"))
            ' A blank from date is an empty string and sorts before any date, so it never fails
            ' this check.
            If StrFrom > StrTo Then ProcAddMsg(XErr, "VALIDATIONS", FnCaption("FromDate") & " must not be after " & FnCaption("ToDate"))
        End Sub

        ''' <summary>Writes the report as an HTML page into the folder REPORT_PATH and returns its URL.</summary>
        Private Function FnWriteReport(ByVal dtReport As DataTable, ByVal drDef As DataRow, ByVal drBranch As DataRow, ByVal dtCtl As DataTable) As String
            Dim StrHtml As New System.Text.StringBuilder
            Dim StrFolder As String = System.Configuration.ConfigurationManager.AppSettings("REPORT_PATH")
            Dim StrDir As String = IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, StrFolder)
            ' RPTID plus a 32-digit GUID makes a new file for each run; earlier files are kept.
            Dim StrFile As String = drDef("RPTID") & "_" & Guid.NewGuid().ToString("N") & ".html"
            Try
                ' Every value placed in the page goes through FnHtml, so text from the database or
                ' the form is HTML-encoded.
                StrHtml.Append("<html><head><title>" & FnHtml(drDef("TITLE")) & "</title></head><body><h2>" & FnHtml(drDef("TITLE")) & "</h2>")
                StrHtml.Append("<p>Branch: " & FnHtml(drBranch("BRID") & " - " & drBranch("BRNAME")) & "</p><p>")
                For Each dcCtl As DataColumn In dtCtl.Columns
                    ' Lists each filled condition with its caption. OprBrID is left out, since the
                    ' branch line above already names the branch used.
                    If dcCtl.ColumnName <> "OprBrID" AndAlso FnCtlValue(dtCtl.Rows(0), dcCtl.ColumnName) <> "" Then StrHtml.Append(FnHtml(FnCaption(dcCtl.ColumnName) & ": " & dtCtl.Rows(0)(dcCtl)) & "<br/>")
                Next
                StrHtml.Append("</p><table border=""1""><tr>")
                For Each dcCol As DataColumn In dtReport.Columns
                    StrHtml.Append("<th>" & FnHtml(dcCol.ColumnName) & "</th>")
                Next
                StrHtml.Append("</tr>")
                For Each drRow As DataRow In dtReport.Rows
                    StrHtml.Append("<tr>")
                    For Each ObjValue As Object In drRow.ItemArray
                        ' Doubles get two decimals with a point, so 1234.5 becomes 1234.50; other
                        ' values go through CStr in FnHtml.
                        If TypeOf ObjValue Is Double Then ObjValue = CDbl(ObjValue).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
                        StrHtml.Append("<td>" & FnHtml(ObjValue) & "</td>")
                    Next
                    StrHtml.Append("</tr>")
                Next
                StrHtml.Append("</table></body></html>")
                ' Creates the folder on first use and does nothing when it already exists.
                IO.Directory.CreateDirectory(StrDir)
                IO.File.WriteAllText(IO.Path.Combine(StrDir, StrFile), StrHtml.ToString())
                ' The URL joins REPORT_PATH and the file name with nothing between them, so the
                ' setting must end with a slash.
                Return "/" & StrFolder & StrFile
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Helpers"
        ''' <summary>
        ''' A missing column and DBNull both read as empty, and values are trimmed, so blank-only
        ''' entries count as empty in every check.
        ''' </summary>
        Private Function FnCtlValue(ByVal drCtl As DataRow, ByVal StrName As String) As String
            If Not drCtl.Table.Columns.Contains(StrName) OrElse IsDBNull(drCtl(StrName)) Then Return ""
            Return CType(drCtl(StrName), String).Trim
        End Function

        ''' <summary>The caption of a field in ScrXmlCaption, else its name.</summary>
        Private Function FnCaption(ByVal StrName As String) As String
            ' Reloads ScrXmlCaption on each call and looks for the Table row whose PageCtlName
            ' equals the field name.
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrXmlCaption)
            Dim XNode As XmlNode = XDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlCaption")
            If XNode Is Nothing Then Return StrName
            Return XNode.InnerText
        End Function

        ''' <summary>
        ''' Parses the ERRMSG block, which FuncGetXMLString supplies as an empty ERRMSG element when
        ''' the message has none.
        ''' </summary>
        Private Function FnErrDoc(ByVal StrErrMsg As String) As XmlDocument
            Dim XErr As New XmlDocument
            XErr.LoadXml(StrErrMsg)
            Return XErr
        End Function

        ''' <summary>Adds a message of a type (VALIDATIONS, WARNINGS ...) to the ERRMSG block.</summary>
        Private Sub ProcAddMsg(ByVal XErr As XmlDocument, ByVal StrType As String, ByVal StrText As String)
            ' One node per type under ERRMSG collects all its MSG children; two failed checks give
            ' one VALIDATIONS node with two MSG elements.
            Dim XType As XmlNode = XErr.DocumentElement.SelectSingleNode(StrType)
            If XType Is Nothing Then XType = XErr.DocumentElement.AppendChild(XErr.CreateElement(StrType))
            XType.AppendChild(XErr.CreateElement("MSG")).InnerText = StrText
        End Sub

        ''' <summary>The ERRMSG block as the pages put it into a JavaScript string: no apostrophes, no line breaks.</summary>
        Private Function FnErrText(ByVal XErr As XmlDocument) As String
            ' Apostrophes are dropped and line breaks turned into spaces; this also changes
            ' message texts that contain apostrophes.
            Return XErr.OuterXml.Replace("'", "").Replace(vbCr, " ").Replace(vbLf, " ")
        End Function

        ''' <summary>
        ''' Converts a DateFormat text to yyyy-MM-dd; ParseExact throws on any other shape.
        ''' </summary>
        Private Function FnIsoDate(ByVal StrDate As String) As String
            Return DateTime.ParseExact(StrDate, Global_asax.DateFormat, Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd")
        End Function

        ''' <summary>
        ''' Converts the value with CStr before encoding it.
        ''' </summary>
        Private Function FnHtml(ByVal ObjValue As Object) As String
            Return System.Net.WebUtility.HtmlEncode(CStr(ObjValue))
        End Function

        ''' <summary>
        ''' Returns the text of the first entity variable with that name, or an empty string when
        ''' none matches.
        ''' </summary>
        Private Function FnEntValue(ByVal ColnEntVar() As Collection, ByVal StrName As String) As String
            For Each ColnVar As Collection In ColnEntVar
                If ColnVar("NAME") = StrName Then Return ColnVar("INNERTEXT")
            Next
            Return ""
        End Function
#End Region

    End Class
End Namespace
