Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.Xml
Imports System.Configuration
''' <summary>
''' Collects report parameters (branch, report option and dates), sends them to the report object
''' objOMan as an XML message together with an array of session-derived environment values, and
''' turns the XML it returns back into form values, client scripts or a downloadable file. Page_Load
''' checks the referrer, login and menu rights, then on first load builds the field DataSet and
''' environment collection, captions and the report list and runs the page-init call; on postback it
''' restores them from ViewState and Session. ColnEntVar and dsFlds are the shared state: each
''' server call serializes both, and the response is parsed back into them. Both are stored in
''' Session under keys prefixed with the screen id at the end of each load and each toolbar action.
''' Toolbar clicks reach the server through btnToolHidden with the action letter in ToolTxt, and
''' answers to message dialogs come back through btnHdnErrMsg.
''' </summary>
Public Class UL_SampleReport_Rpt
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every server round trip goes through this object (FnInitPage, FnSetToDB, FnSetToDBAutoExcel,
    ''' FnCallFrmUIEvent, FnRtnListItem); Page_Load sets its ScrXmlCaption and ScrXmlSchema on every
    ''' request before any of those calls.
    ''' </summary>
    Dim objOMan As New WELNONO.OM_Reports.OM_Report
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Obtained once per request; FnGetIt joins the "CALLED" session string with it and
    ''' ProcRetKeyFldValFrmSes splits on it, so both sides must get the same delimiter.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim strlang As String
    Dim dsXML As New Data.DataSet
    ''' <summary>
    ''' An empty ERRMSG element handed to FuncSetXMLString and FuncisMnuValid as the error-message
    ''' part of each outgoing message.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Starts False on each request; only btnHdnErrMsg sets it to True, after the user answers "Y",
    ''' and it is then passed to every server call made in that request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' Holds the message XML from the last server response; FnShowMsgPage loads it as XML and
    ''' expects an ERRMSG root, so it must be filled before a message is shown.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Set only from the ReportId query string on first load; FnInitScrSessions copies it into
    ''' Session("evRptCode"), which procInitEntVar places in the environment collection.
    ''' </summary>
    Dim StrReportId As String
    ''' <summary>
    ''' Caption XML built on first load and kept in ViewState, so postbacks hand the same captions
    ''' to objOMan without rebuilding them.
    ''' </summary>
    Dim StrXmlCaption As String
    ''' <summary>
    ''' Schema of dsFlds, kept in ViewState; FuncGetXMLString uses it to read responses back into
    ''' the three tables FnInitDataset creates.
    ''' </summary>
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' DataSet named DETAIL with tables TBLCONTROL, TBLCONTROLDEF and TBLOMTASK, each read and
    ''' written through row 0; persisted in Session under the screen id plus "Dsflds".
    ''' </summary>
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Environment variables: each element is a Collection holding the value under key "INNERTEXT"
    ''' and the variable name under key "NAME"; lookups scan the array by name.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_SampleReport_Rpt_View.aspx"
    Dim StrAddPageName As String = "UL_SampleReport_Rpt.aspx"
    ''' <summary>
    ''' Menu id (first field of HdnPageQryStrVal), set on every load before the report list is
    ''' filled and reused by FnCtlSpecTasks.
    ''' </summary>
    Dim str_GblMnuId As String = ""
#Region " Web Form Designer Generated Code "

    '''<summary>
    '''    Required method for Designer support - do not modify 
    '''    the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Carries "menu|screen|menupath|rights" between requests; FnRetPageHdnVal reads its fields by
    ''' 1-based position, and the screen field prefixes every Session key this page uses.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Screen type sent to the client toolbar script; FnChangeToPreTBAction and FnShowMsgPage fall
    ''' back to "N" when ViewState has none.
    ''' </summary>
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds the user's answer to the last message dialog; btnHdnErrMsg treats "Y" as permission to
    ''' override and clears it afterwards.
    ''' </summary>
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAutoGenerate As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Current toolbar action letter; FnToolbarActions handles "L" (clear), "P" (print) and "E"
    ''' (execute), and "Z" is used when no action applies.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' On first load it is prefixed with the action letter and "#", so an action "E" and a stored
    ''' value "abc" give "E#abc".
    ''' </summary>
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Report list filled by FnFillcombo; its first item is always "&lt;Select&gt;" with an empty
    ''' value, which is what an empty OptionType selects.
    ''' </summary>
    Protected WithEvents CBOOptionType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOOptionType As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDAsOnDate_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTPrdID As TTtext.FRW.TTtext
    Protected WithEvents LTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDFromDate As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDToDate As System.Web.UI.WebControls.Label
    Protected WithEvents TTDAsOnDate As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTBrID As TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As TTtext.FRW.TTtext
    Protected WithEvents TTDFromDate As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDToDate As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VCBOOptionType As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDAsOnDate_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs designer initialization; like every event handler on this page it publishes any
    ''' exception, stores a localized message in Session("TTErrMsg") and redirects to the shared
    ''' error page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Try
            '
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            '
            InitializeComponent()
        Catch ex As Exception
            ' Helper methods below mostly rethrow, so their failures surface in one of these
            ' handler-level catch blocks rather than being handled where they occur.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Gatekeeping comes first (referrer, session timeout script, login, menu rights); then first
    ''' loads build all state and postbacks restore it, and every path that reaches the end stores
    ''' the collection and dataset back into Session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim StrJavaScript As String
            Dim strScript As String
            Dim StrBckPagName As String
            StrBckPagName = ""
            ' The last URL segment of the referrer names the calling page, for example a referrer
            ' ending in "/app/Menu.aspx" gives "Menu.aspx"; a request with no referrer leaves it
            ' empty.
            If (Not Request.UrlReferrer Is Nothing) Then
                StrBckPagName = Request.UrlReferrer.Segments((Request.UrlReferrer.Segments.Length - 1))
            End If
            If (StrBckPagName = "") Then
                ' Passing False does not end the response here, so no ThreadAbortException reaches
                ' the surrounding Catch, and the script below still runs before Exit Sub.
                Response.Redirect("~/UI_login.aspx", False)
                strScript = "<SCRIPT language='javascript'>window.location.href = '/UI_Logout.aspx'</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If

            'Timeout Script
            StrJavaScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            Page.RegisterStartupScript("SessionExp", StrJavaScript)

            'Check whether the User is Logged in or not
            If Session("evUsrId") = "" Then
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If

            ' On first load the hidden menu/screen/path/rights string is rebuilt from the query
            ' string before anything below reads it.
            If Not IsPostBack Then
                FnInitScrSessions()
            End If

            Session("UNQID") = Session.SessionID
            'set a unique id for this session of the screen
            'Check whether the user has access rights for the corresponding Menu Item
            Dim res() As [String] = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)

            If (Not (res(0) = "-1")) Then
                ' The first refusal shows the message with action "PB" and sets the ViewState
                ' flag; when the dialog posts back, the flag is "True" and ProcBtnUp sends the
                ' user one menu level up.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = res(1)
                    FnShowMsgPage("PB")
                End If
                Exit Sub
            End If

            ' The screen type left in Session by FnGetIt is moved into ViewState and HdnScrType,
            ' and the session copy is cleared, so only the next load of this page consumes it.
            If (Session("evScrType") <> Nothing) And Not (Trim(Session("evScrType")) = "") Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            ' Loads the stored collection for this screen or, when none is stored, builds a fresh
            ' one; ProcRefreshSessions and later calls need ColnEntVar in place.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            'For Menu Item
            str_GblMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            If Not IsPostBack Then
                ' Order matters: dsFlds must exist before the report list is filled and the
                ' page-init call is made, because both serialize it, and procInitEntVar resets the
                ' environment collection to fresh session values.
                FnInitDataset()
                procInitEntVar()
                ProcAsgnEntValues()
                '*****************Do not remove the following function ***********
                StrXmlCaption = FnXMLforCaption()
                Dim DetXmlCapDoc As New XmlDocument
                DetXmlCapDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(DetXmlCapDoc)
                StrXmlCaption = DetXmlCapDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                'Added during 1.11 patch release for A.Drop down list
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                'end ***Do not remove the following function call*********

                'Added for audit trial insert call
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                'modified for reports
                FnFillcombo(CBOOptionType, str_GblMnuId)

                ' BtnTriggered is left in Session by FnGetIt or BtnParent on an earlier request,
                ' telling this first load to replay a GetIt jump or a return from a child screen.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The toolbar action saved for this screen by the calling side; with none
                        ' saved, the rest of the first-load work, including storing state, is
                        ' skipped.
                        Dim StrParentToolBarAction As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If StrParentToolBarAction = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", StrParentToolBarAction)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Copies the screen-scoped dataset to the unscoped "Dsflds" key; after the
                        ' replayed toolbar action runs, dsFlds is taken back from that key, the
                        ' key removed, and the controls refilled from it.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask()
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                Dim res1 As Object
                ' The page-init call returns "-1" on success; any other status shows the returned
                ' message using the first letter of the operation tag, which is "Z" from
                ' procInitEntVar and gives an "ok" box.
                res1 = FnPageInitFuncs()

                If Not (res1 = "-1") Then
                    Me.ViewState("IsFromPostBack") = "True"
                    FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1))
                    Exit Sub
                End If
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                ' Remembers the task-group script produced by the first load under a separate
                ' ViewState key.
                Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                FnFocusToFirstCtl()
            Else
                ' Postback path: schema and captions come back from ViewState, and the collection
                ' and dataset from Session, so event handlers that run after Load see the state of
                ' the previous request.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Storing again after every load keeps Session in step with whatever this load
            ' changed; toolbar actions store again after their own changes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            ' Screen id (second field of HdnPageQryStrVal) that prefixes the Session keys used for
            ' GetIt hand-over.
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On first load the hand-over keys are removed after Page_Load has used them, so a
                ' later visit to this screen does not replay the same jump.
                If Not (Session(StrScrId & "PrntTlBarAXN") Is Nothing) Then Session.Remove(StrScrId & "PrntTlBarAXN")
                If Not (Session(StrScrId & "CALLED") Is Nothing) Then Session.Remove(StrScrId & "CALLED")
            End If
            ' If no earlier step in this request registered the task script, it is registered
            ' under the "DefaultExecuteTask" key instead.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' The OM task-group script kept in ViewState is registered on every render, so
            ' client-side control states are re-applied after each postback; a key already
            ' registered in this request is not registered twice.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"))
            End If

            Dim strScript As String
            ' The closing script tag is split across two strings, and fnOnProcessEnd runs on the
            ' client after the page loads.
            strScript = "<script language=JavaScript>"
            strScript += "fnOnProcessEnd();<"
            strScript += "/script>"
            Me.RegisterStartupScript("OnProcessEnd", strScript)

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#Region "Action Methods"

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The client sets ToolTxt to the action letter before posting through this hidden
            ' button; surrounding spaces are trimmed.
            FnToolbarActions(ToolTxt.Value.Trim)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a workbook through Excel interop from the report rows and saves it under the folder
    ''' in the AUTO_REPORT app setting. Returns nothing; it reports failure through a client script
    ''' or the error page.
    ''' </summary>
    Function FOR_EXCEL_DOWNLOAD() As String
        Try
            ' Controls are copied into dsFlds and the time stamp refreshed before serializing, so
            ' the report request carries the current form values.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            'Call to Open Report and Get String from OM.
            Dim res() As String = objOMan.FnSetToDBAutoExcel(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Dim dataSet As New Data.DataSet
            Dim brnametitle As String
            Dim rpttitle As String
            Dim reportname As String
            Dim autoformate As String
            Dim filetype As String = ".xls"

            ' On success res(1) is report XML whose first row also carries the branch title,
            ' report title, report name and output format in extra columns.
            If (res(0) = "-1") Then
                dataSet = objTdll.FnXMLToDS(res(1), "")
                brnametitle = dataSet.Tables(0).Rows(0)("BRNAMETITLE").ToString
                rpttitle = dataSet.Tables(0).Rows(0)("RPTTITLE").ToString
                reportname = dataSet.Tables(0).Rows(0)("RPT_NAME").ToString
                autoformate = dataSet.Tables(0).Rows(0)("RPTAUTOFORMAT").ToString
                Dim optiontype As String = CBOOptionType.SelectedItem.Text
                filetype = ".xls"


                ' The four metadata columns are removed so the header and data loops below write
                ' only report columns.
                dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("BRNAMETITLE"))
                dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("RPTTITLE"))
                dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("RPTAUTOFORMAT"))
                dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("RPT_NAME"))

                'early binding. Add Microsoft Excel 11.0 Object Library on the COM tab in the Add References dialog. 
                Dim excel As Microsoft.Office.Interop.Excel.Application
                Dim Workbook As Microsoft.Office.Interop.Excel.Workbook
                Dim sheet1 As Microsoft.Office.Interop.Excel.Worksheet

                'Start a new workbook in Excel. 
                excel = New Microsoft.Office.Interop.Excel.Application
                Workbook = excel.Workbooks.Add()
                sheet1 = Workbook.ActiveSheet
                'Add table headers going cell by cell. 
                Dim cols As Integer = 0
                Dim rows As Integer = 0
                ' Layout: branch title in row 1 column F, report title in row 2, column names in
                ' row 3, with rows 1-3 bold and rows 1-2 merged across a fixed range.
                excel.Cells(1, 6) = brnametitle
                excel.Cells(1, 6).Style.Font.Size = 14
                excel.Cells(2, 1) = rpttitle
                excel.Cells(1, 25).Merge()
                excel.Range("F1:BO1").MergeCells = True
                excel.Range("A2:BO2").MergeCells = True
                excel.Range("F1:BO1").EntireRow.Font.Bold = True
                excel.Range("A3:BO3").EntireRow.Font.Bold = True

                cols = 0
                ' rows starts at 2 and is incremented before each row, and data goes to rows + 1,
                ' so the first data row lands in sheet row 4, just under the headers.
                rows = 2
                For Each col As Data.DataColumn In dataSet.Tables(0).Columns
                    cols += 1
                    excel.Cells(3, cols) = col.ColumnName
                Next

                cols = 0
                For Each r As Data.DataRow In dataSet.Tables(0).Rows
                    rows += 1
                    cols = 0
                    For Each col As Data.DataColumn In dataSet.Tables(0).Columns
                        cols += 1
                        excel.Cells(rows + 1, cols) = r(col.ColumnName)
                    Next
                Next

                ' The format flag picks the file extension and content type; any other value keeps
                ' ".xls".
                If autoformate = "AUTOEXCEL" Then
                    filetype = ".xls"
                    Response.ContentType = "application/vnd.ms-excel"
                ElseIf autoformate = "AUTOPDF" Then
                    filetype = ".pdf"
                    Response.ContentType = "application/pdf"
                ElseIf autoformate = "AUTODOC" Then
                    filetype = ".doc"
                    Response.ContentType = "application/vnd.doc"
                ElseIf autoformate = "AUTOEXCELMORE" Then
                    filetype = ".xlsx"
                    Response.ContentType = "application/vnd.ms-excel"
                End If



                ' The setting is a folder prefix joined directly to the report name and extension,
                ' so "Reports\" with name "TB" and AUTOEXCEL gives "Reports\TB.xls"; the setting
                ' must end with a path separator.
                Dim fpath = System.Configuration.ConfigurationSettings.AppSettings.Get("AUTO_REPORT")
                Dim filepath As String = reportname
                filepath = fpath & filepath & filetype

                'AutoFit the columns in the Excel worksheet. 
                sheet1.Columns.AutoFit()

                Dim WriteEnabled As Boolean = False
                Dim fullPath As String = filepath
                Try
                    Dim file As System.IO.FileStream
                    'check if file is not ReadOnly 
                    file = System.IO.File.OpenWrite(fullPath)
                    file.Close()
                Catch fex As Exception
                    WriteEnabled = False
                End Try

                'Delete the file if it already exists. 
                If System.IO.File.Exists(fullPath) Then System.IO.File.Delete(fullPath)
                'Save the new file in the configured path. 
                Workbook.SaveAs(fullPath)
                excel.Workbooks.Open(fullPath)
                excel.Visible = True
            Else
                ' Failure path: shows the current StrRtnErrMsg in an alert with "ok" for button
                ' type, default focus and default event.
                Dim strChildPage As String = "ok"
                Dim strChildPage2 As String = "ok"
                Dim strChildPage3 As String = "ok"
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>FnDispMsg1('" & StrRtnErrMsg & "','','','" & strChildPage & "', 'Alert',true,'" & strChildPage2 & "','" & strChildPage3 & "');"
                strScript += "</SCRIPT>"
                Page.RegisterStartupScript("ErrorMsg", strScript)
            End If

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Function

    'modified for reports call to ss
    Private Sub btnAutoGenerate_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoGenerate.ServerClick
        ' Sends the form to FnSetToDBAutoExcel and streams the result back as a file download; a
        ' status of "CSV" produces comma-separated text, "-1" a rendered grid or text file, and
        ' anything else an error alert.
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim res() As String = objOMan.FnSetToDBAutoExcel(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            If res(0) = "CSV" Then
                Dim dataSet As New Data.DataSet
                dataSet = objTdll.FnXMLToDS(res(1), "")
                Dim builder As StringBuilder = New StringBuilder
                Dim dt As New Data.DataTable
                dt = dataSet.Tables(0)
                ' VB array bounds are inclusive, so this holds Count + 1 entries; only the first
                ' Count are filled.
                Dim hdrs(dt.Columns.Count) As String
                Dim ctr As Integer = 0
                For Each dc As Data.DataColumn In dt.Columns
                    hdrs(ctr) = dc.ColumnName
                    ' The three metadata columns are left out of the header; each kept name is
                    ' followed by a comma, and the trailing comma is cut afterwards, so "A,B,"
                    ' becomes "A,B".
                    If hdrs(ctr).ToString <> "BRNAMETITLE" And hdrs(ctr).ToString <> "RPTTITLE" And hdrs(ctr).ToString <> "RPTAUTOFORMAT" Then

                        builder.Append(hdrs(ctr).ToString + ",")
                    End If
                    ctr += 1
                Next
                builder.Remove(builder.Length - 1, 1)
                builder.AppendLine()
                For Each r As Data.DataRow In dt.Rows
                    For Each colm As Data.DataColumn In dt.Columns

                        ' Data rows skip the same three columns as the header so values line up;
                        ' each value goes through WriteCSV before its comma.
                        If colm.ColumnName.ToString <> "BRNAMETITLE" And colm.ColumnName.ToString <> "RPTTITLE" And colm.ColumnName.ToString <> "RPTAUTOFORMAT" Then

                            builder.Append(WriteCSV(r(colm.ColumnName).ToString()) + ",")
                        End If
                    Next
                    builder.Remove(builder.Length - 1, 1)
                    builder.AppendLine()
                Next

                Dim filetype As String = ".csv"
                Dim optiontype As String = CBOOptionType.SelectedItem.Text
                ' Clears anything already buffered so the download holds only the CSV text; the
                ' file name is the selected report text plus ".csv", such as "Trial Balance.csv".
                Response.Clear()
                Response.Buffer = True
                Response.ContentType = "text/csv"
                Response.AppendHeader("Content-Disposition", "attachment; filename=" & optiontype & filetype)
                Response.Charset = ""
                System.Web.HttpContext.Current.Response.Output.Write(builder.ToString())
                System.Web.HttpContext.Current.Response.Flush()
                ' SuppressContent stops the page markup from being appended after the flushed
                ' file, and CompleteRequest skips the remaining pipeline events; Return then
                ' leaves the handler.
                System.Web.HttpContext.Current.Response.SuppressContent = True
                System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Return


            Else


                Dim dataSet As New Data.DataSet

                ' "-1" is the success status; on success res(1) is report XML with the branch
                ' title, report title and output format as extra columns.
                If (res(0) = "-1") Then
                    dataSet = objTdll.FnXMLToDS(res(1), "")
                    Dim brnametitle As String = dataSet.Tables(0).Rows(0)("BRNAMETITLE").ToString
                    Dim rpttitle As String = dataSet.Tables(0).Rows(0)("RPTTITLE").ToString
                    Dim autoformate As String = dataSet.Tables(0).Rows(0)("RPTAUTOFORMAT").ToString
                    Dim filetype As String = ".xls"
                    If res(0) = "CSV" Then filetype = ".csv"

                    Dim optiontype As String = CBOOptionType.SelectedItem.Text
                    Dim dt As New Data.DataTable
                    dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("BRNAMETITLE"))
                    dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("RPTTITLE"))
                    dataSet.Tables(0).Columns.Remove(dataSet.Tables(0).Columns("RPTAUTOFORMAT"))
                    dt = dataSet.Tables(0)

                    ' An in-memory GridView renders the table as HTML; paging is off so every row
                    ' is written.
                    Dim dg As New System.Web.UI.WebControls.GridView
                    dg.AllowPaging = False
                    dg.DataSource = dt
                    dg.DataBind()
                    ' Marks numeric-looking cells for the number style written before the grid, so
                    ' spreadsheet programs opening the HTML keep two decimals.
                    ClsAssign(dg)
                    Response.Clear()
                    Response.Buffer = True

                    ' The format flag picks the extension and content type; AUTOPDF is sent as an
                    ' .htm HTML page, and an unknown flag keeps ".xls" with no content type set
                    ' here.
                    If autoformate = "AUTOEXCEL" Then
                        filetype = ".xls"
                        Response.ContentType = "application/vnd.ms-excel"
                    ElseIf autoformate = "AUTOPDF" Then

                        filetype = ".htm"
                        Response.ContentType = "text/html"
                    ElseIf autoformate = "AUTODOC" Then

                        filetype = ".doc"
                        Response.ContentType = "application/vnd.doc"

                    ElseIf autoformate = "AUTOEXCELMORE" Then

                        filetype = ".xls"
                        Response.ContentType = "application/vnd.ms-excel"

                    ElseIf autoformate = "AUTODOCMORE" Then

                        filetype = ".doc"
                        Response.ContentType = "application/vnd.doc"


                    ElseIf autoformate = "AUTOTXT" Then

                        filetype = ".txt"
                        Response.ContentType = "text/plain"

                    ElseIf autoformate = "TXTFILE" Then
                        filetype = ".txt"
                        Response.ContentType = "text/plain"


                    End If
                    If res(0) = "CSV" Then
                        Response.ContentType = "text/csv"
                        autoformate = "csv"
                        filetype = ".csv"

                    End If
                    Response.AppendHeader("Content-Disposition", "attachment; filename=" & optiontype & filetype)
                    Response.Charset = ""

                    Dim oStringWriter As StringWriter = New StringWriter
                    Dim oHtmlTextWriter As HtmlTextWriter = New HtmlTextWriter(oStringWriter)

                    'text file format
                    If autoformate = "TXTFILE" Then
                        Dim strtemp As String = ""
                        For Each r As Data.DataRow In dataSet.Tables(0).Rows
                            Dim textValue As String = r(0).ToString()
                            If strtemp = "" Then
                                strtemp = textValue
                            Else
                                strtemp = strtemp & " " & textValue
                            End If
                        Next
                        oHtmlTextWriter.Write(strtemp)

                    Else
                        ' Other formats write a title div (report title then branch name) and a
                        ' style rule for the "number" class ahead of the grid HTML.
                        oHtmlTextWriter.Write("<div> " & rpttitle & "" & brnametitle & "</div>")
                        oHtmlTextWriter.WriteLine("<style>.number {mso-number-format:0\.00; } </style>")

                        dg.RenderControl(oHtmlTextWriter)
                    End If


                    ' Same ending as the CSV path: write, flush, suppress page markup and complete
                    ' the request.
                    System.Web.HttpContext.Current.Response.Output.Write(oStringWriter.ToString())
                    System.Web.HttpContext.Current.Response.Flush()
                    System.Web.HttpContext.Current.Response.SuppressContent = True
                    System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
                Else
                    ' Failure path: res(1) is the message text shown in the alert.
                    StrRtnErrMsg = res(1)
                    Dim strChildPage As String = "ok"
                    Dim strChildPage2 As String = "ok"
                    Dim strChildPage3 As String = "ok"
                    Dim strScript As String
                    strScript = "<SCRIPT language='javascript'>FnDispMsg1('" & StrRtnErrMsg & "','','','" & strChildPage & "', 'Alert',true,'" & strChildPage2 & "','" & strChildPage3 & "');"
                    strScript += "</SCRIPT>"
                    Page.RegisterStartupScript("ErrorMsg", strScript)

                End If
            End If

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Applied after DataBind, when rows exist; any data cell whose text contains a dot gets class
    ''' "number", so "12.50" is marked and "1250" is not.
    ''' </summary>
    Protected Sub ClsAssign(ByVal DataGrid As System.Web.UI.WebControls.GridView)
        For Each row As GridViewRow In DataGrid.Rows
            If row.RowType = DataControlRowType.DataRow Then
                For Each Cell As Object In row.Cells
                    If Cell.Text.Contains(".") Then
                        Cell.Attributes.Add("class", "number")
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Raises the server-side ServerClick event of btnHidden through FnUIEventRtnFuncs; a non "-1"
    ''' status shows the returned message, otherwise the response is applied to the form.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim arrResults As Object = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If (Not (arrResults = "-1")) Then
                ' "True#btnHidden" lets btnHdnErrMsg know the message came from this event and
                ' return focus to btnHidden after the dialog closes.
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim)
                FnGetOMTaskGroup(dsFlds)
            Else
                ' Success: controls are refilled from the returned dataset, session values named
                ' by the server are set, and any script returned in evOMSplValue is registered.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim StrOMEvntScript As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrOMEvntScript)
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' Registers the client navigation to the parent menu; BtnTriggered tells the next
            ' first load that the jump came from a parent action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Resolves the screen code typed into txtGetIt and jumps to it; see FnGetIt.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            ' The dialog posts back here; "Y" means the user accepted the warning and the same
            ' toolbar action is retried with override allowed.
            Dim StrValue As String = HdnErrMsgvalue.Value
            If StrValue = "Y" Then
                blnAllowOverride = True
                ' The operation tag and toolbar action are replayed with blnFrmShowMsg True, so no
                ' second audit entry is written for the same action.
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' The menu-rights refusal from Page_Load ends here: the user goes one menu level
                ' up and the flag is reset.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Me.ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If
                If Not (IsNothing(Me.ViewState("IsFromEvent"))) Then
                    ' A value such as "True#btnHidden" splits into the flag "True" and the control
                    ' to focus, "btnHidden".
                    Dim FldList() As [String] = Me.ViewState("IsFromEvent").Split("#")
                    Select Case FldList.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = FldList(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = FldList(0)
                            SetFocus(FldList(1))
                    End Select
                End If
                ' When the message did not come from a control event, the form and toolbar are put
                ' back to the state before the action that raised the message.
                If Not (Me.ViewState("IsFromEvent") = "True") Then
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnChangeToPreTBAction()
                Else
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Drops the per-request references held in fields once the page has rendered.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Collection Variable Methods"
    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 24 gives 25 slots, indexes 0 to 24; each slot below gets a
            ' Collection keyed by "INNERTEXT" and "NAME", the keys FnChangeColValues and
            ' FnRtnColValue depend on.
            ReDim ColnEntVar(24)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ' Menu id, screen id and access rights come from fields 1, 2 and 4 of
            ' HdnPageQryStrVal.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z"; FnShowMsgPage treats "Z" like "E" and "PB" and
            ' defaults to an "ok" message box.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' evGenUniqueID is the ASP.NET session id.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add(Session("evRptCode"), "INNERTEXT")
            ColnEntVar(18).Add("evRptCode", "NAME")

            ColnEntVar(19) = New Collection
            ' evOMSplValue and evOMSessionValue start empty and are filled by server responses: a
            ' client script for btnHidden and a list of session assignments for
            ' FnAssgnSessValFrmOM.
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSplValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add("", "INNERTEXT")
            ColnEntVar(20).Add("evOMSessionValue", "NAME")
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(21).Add("evCmpName", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedBy", "NAME")

            ColnEntVar(24) = New Collection
            ColnEntVar(24).Add("", "INNERTEXT")
            ColnEntVar(24).Add("evModifiedDate", "NAME")
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Menu Navigation Methods"
    ''' <summary>
    ''' Looks up the parent menu entry and registers a client script that navigates to it.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim StrLink, StrUrl, StrMnuType, strScript, OldHdnPageQryStrVal As String
        Try
            Dim dsMenu As New DataSet
            ' The first argument is a key built from screen id, user id and the time of day; the
            ' others are the current menu id, user and role.
            dsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                ' A returned table is expected to hold at least one row.
                Dim drMenu As DataRow = dsMenu.Tables(0).Rows(0)
                ' HdnPageQryStrVal is temporarily replaced by the target's four fields so
                ' FnRetPageHdnVal can build the query string, then restored before the response.
                OldHdnPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String")
                StrLink = FnChkDBNull(drMenu("link"), "String")
                StrMnuType = FnChkDBNull(drMenu("MnuType"), "String")
                ' Type "M" entries use the link as is; others get the four fields appended, for
                ' example "Page.aspx?ACR=R&MID=M1&SCR=S1&MPT=P".
                If StrMnuType = "M" Then
                    StrUrl = StrLink
                Else
                    StrUrl = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = OldHdnPageQryStrVal
                drMenu = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrUrl & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same as ProcBtnUp but asks for the top-level menu entry and registers under the "CloseMenu"
    ''' key.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim StrLink, StrUrl, StrMnuType, strScript, OldHdnPageQryStrVal As String
        Try
            Dim dsMenu As New DataSet
            dsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                Dim drMenu As DataRow = dsMenu.Tables(0).Rows(0)
                OldHdnPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String")
                StrLink = FnChkDBNull(drMenu("link"), "String")
                StrMnuType = FnChkDBNull(drMenu("MnuType"), "String")
                If StrMnuType = "M" Then
                    StrUrl = StrLink
                Else
                    StrUrl = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = OldHdnPageQryStrVal
                drMenu = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrUrl & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Collection Insert and Retrieval Values from Storage"
    Private Sub AsgnEntColintoStorage()
        Try
            ' Session keys are the screen id plus a suffix, so screen "S1" stores its collection
            ' under "S1EntColl"; different screens keep separate state in one session.
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrId & "EntColl") Is Nothing Then
                Session.Add(strScrId & "EntColl", ColnEntVar)
            Else
                Session(strScrId & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' A stored collection wins; only when none is stored is a fresh one built from session
            ' values.
            If Session(strScrId & "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strScrId & "EntColl")
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "DataSet Insert and Retrieval Values from Session"
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrId & "Dsflds") Is Nothing Then
                Session.Add(strScrId & "Dsflds", dsFlds)
            Else
                Session(strScrId & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' If nothing is stored for this screen, dsFlds keeps whatever it held before.
            If Session(strScrId & "Dsflds") IsNot Nothing Then dsFlds = Session(strScrId & "Dsflds")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region " Page Level Sub-Routines "
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language is preferred and the branch default language is the fallback;
            ' strlang selects caption resources and error-message text.
            If Not (IsNothing(Session("evUsrBrwLang"))) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now().Date
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")

            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcPrintAction()
        Try
            ' Any status other than "-1" is shown as a message; on success the report URL returned
            ' in TBLCONTROLDEF row 0 is opened in a new window.
            Dim OMReturn As Object = FnPrintValues()
            If (OMReturn <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                Dim drCtrlRow As DataRow
                drCtrlRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drCtrlRow("URL"))
                drCtrlRow = Nothing
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcExecuteAction()
        Try
            ' Same flow as printing, plus focus on the first control after the report window is
            ' opened.
            Dim OMReturn As Object = FnExecuteValues()
            If (OMReturn <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                Dim drCtrlRow As DataRow
                drCtrlRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drCtrlRow("URL"))
                drCtrlRow = Nothing
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcClearAction()
        Try
            ' The dataset is cleared before the controls so both hold empty values when the next
            ' action serializes the form.
            FnClearDataset()
            FnClearCtls()
            FnFocusToFirstCtl()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub FnChangeToPreTBAction()
        Try
            Dim TBarAXN As String
            Dim PrevScrType As String
            ' Rebuilds the client toolbar for the screen type kept in ViewState, defaulting to
            ' "N".
            If (Me.ViewState("ScrType") <> Nothing) Then
                PrevScrType = Me.ViewState("ScrType")
            Else
                PrevScrType = "N"
            End If
            HdnScrType.Value = Trim(PrevScrType)
            TBarAXN = "<SCRIPT language='javascript'>objTB.Build('" & Trim(PrevScrType) & "');objTB.fnChangeTBBtn('" & Trim(PrevScrType) & "');</SCRIPT>"
            Page.RegisterStartupScript("ChangeToPreTBAction", TBarAXN)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusScript As String
            ' Focus is applied only if the element is enabled; the fixed "focus" key means only
            ' the first focus request registered in a request is used.
            strFocusScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            Page.RegisterStartupScript("focus", strFocusScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            ' The "DefaultOMTask" key lets a second task script be registered when "OMTask" is
            ' already taken in this request.
            If IsFromPB = False Then
                'add script to browser
                RegisterStartupScript("OMTask", strScript)
            Else
                RegisterStartupScript("DefaultOMTask", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            ' Every task row is blanked before a request is sent, so the server receives empty
            ' task fields instead of instructions it returned earlier.
            For i As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As Data.DataView)
        Try
            'Assign values to Captions
            Dim strCtlName As String
            Dim DetXmlNodLst As XmlNodeList
            Dim DetXmlNode As XmlNode
            ' For each view row, the caption whose PageCtlName matches the derived name receives
            ' the row's Value.
            For i As Integer = 0 To DView.Count - 1

                '***Code Modified for HPQC Bug No {R1B-459} - Start
                strCtlName = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), strCtlName.Length + 2) & "']/PageCtlName"
                '***Code Modified for HPQC Bug No {R1B-459} - End
                DetXmlNode = xmlDoc.SelectSingleNode(strCtlName)
                If Not IsNothing(DetXmlNode) Then
                    DetXmlNodLst = DetXmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If DetXmlNodLst.Count > 0 Then
                        DetXmlNodLst.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled because the path is placed inside a JavaScript string
            ' literal, so "a\b" is written as "a\\b" and read by the browser as "a\b".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim StrMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Resource keys are the menu id plus the caption name, such as menu id + "_BrID"; the
            ' literal text is used when no resource value is found.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Loan Consolidate", "PGCaption", objTdll.FNReadResource(StrMenuId & "_PGCaption", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrMenuId & "_BrID", strlang, "CAPTION"))
            LTTDAsOnDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "As On Date", "AsOnDate", objTdll.FNReadResource(StrMenuId & "_AsOnDate", strlang, "CAPTION"))
            LCBOOptionType.Text = FnAsgnCaptn(xmlDoc, "Report Name", "OptionType", objTdll.FNReadResource(StrMenuId & "_OptionType", strlang, "CAPTION"))
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Quotes a value only when needed: text containing a double quote, comma, CR or LF is wrapped
    ''' in quotes with inner quotes doubled, so a"b becomes "a""b" and 1,5 becomes "1,5"; other text
    ''' is unchanged and Nothing gives an empty string.
    ''' </summary>
    Public Shared Function WriteCSV(ByVal input As String) As String

        Dim hasQuotes As Boolean
        Dim hasComma As Boolean
        Dim value As Char

        If input Is Nothing Then
            Return String.Empty
        End If

        hasQuotes = False
        hasComma = False

        For Each value In input

            If (value = """"c) Then
                hasQuotes = True
            ElseIf (value = ","c) Then
                hasComma = True
            End If

        Next

        If hasQuotes Or hasComma Or input.IndexOfAny(New Char() {ChrW(13), ChrW(10)}) >= 0 Then Return """" & input.Replace("""", """""") & """"
        Return input

    End Function
#End Region

#Region "Toolbar Methods"
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' Saves the last character of the current operation tag, so print and execute can
            ' restore it and dialogs can return to it.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Select Case Action
                Case "L" 'New
                    ' blnFrmShowMsg is True when an action is replayed after a dialog or a GetIt
                    ' hand-over, which skips writing a second audit entry.
                    If Not (blnFrmShowMsg) Then _
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcClearAction()

                Case "P" 'Print
                    If Not (blnFrmShowMsg) Then _
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Print and execute set the tag to their own letter only while the server call
                    ' runs, then put back the previous one.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                Case "E" 'Execute
                    If Not (blnFrmShowMsg) Then _
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcExecuteAction()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

            End Select

            ' Any other action letter changes nothing, but state is still stored back into
            ' Session.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnGetIt()
        Try
            ' Reads the raw posted text box value and upper-cases it, so the typed code matches
            ' regardless of case.
            Dim StrgetitValue As String = Request.Form("txtGetIt").ToUpper()
            Dim collGetItDet As New Collection

            ' FnGetItCommon returns Nothing when the code cannot be resolved, which only moves
            ' focus back to the text box.
            collGetItDet = objUIFunctions.FnGetItCommon(StrgetitValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(collGetItDet) Then
                SetFocus("txtGetIt")
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' HasValues of -1 means a target screen was found and its details are in the
                ' collection.
                If (collGetItDet.Item("HasValues") = -1) Then
                    Dim OldHdnPageQryStrVal As String = HdnPageQryStrVal.Value
                    'added for MID when we use GetIt in the OnExit
                    HdnPageQryStrVal.Value = collGetItDet.Item("MnuId") + "|"
                    HdnPageQryStrVal.Value += collGetItDet.Item("ScreenId") + "|"
                    HdnPageQryStrVal.Value += collGetItDet.Item("MenuPath") + "|"
                    HdnPageQryStrVal.Value += collGetItDet.Item("AccessRights")
                    ' The hand-over string for the target screen holds acronym, screen type and
                    ' mode at positions 0 to 2, with key fields from position 3, matching what
                    ' ProcRetKeyFldValFrmSes reads.
                    Session(collGetItDet.Item("ScreenId") & "CALLED") = collGetItDet.Item("ScrAcronym") + StrSeperator
                    Session(collGetItDet.Item("ScreenId") & "CALLED") += collGetItDet.Item("ScrType") + StrSeperator
                    Session(collGetItDet.Item("ScreenId") & "CALLED") += collGetItDet.Item("Mode") + StrSeperator
                    Session(collGetItDet.Item("ScreenId") & "CALLED") += collGetItDet.Item("KeyFields")
                    Session(collGetItDet.Item("ScreenId") & "PrntTlBarAXN") = collGetItDet.Item("Mode")
                    ' Screen types "EV" and "N" treat PageType as a script that opens a new
                    ' window; other types, and results with SplitLength 1 or less, treat it as a
                    ' URL to redirect to.
                    If (collGetItDet.Item("SplitLength") > 1) Then
                        Select Case UCase(collGetItDet.Item("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                Me.RegisterStartupScript("OpenNewWindow", collGetItDet.Item("PageType"))
                            Case "N"
                                Me.RegisterStartupScript("OpenNewWindow", collGetItDet.Item("PageType"))
                            Case Else
                                Response.Redirect(collGetItDet.Item("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(collGetItDet.Item("PageType"), False)
                    End If
                    ' The hidden value was swapped to the target's fields for this call only and
                    ' is put back afterwards.
                    HdnPageQryStrVal.Value = OldHdnPageQryStrVal
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Collection related Functions"

    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim TempValue As Object
            ' A Collection item cannot be replaced in place, so the value is removed and re-added
            ' under the same key; every element with a matching name is updated and an unknown
            ' name changes nothing.
            For i = 0 To UBound(ColnEntVar)
                If (ColnEntVar(i).Item("NAME") = ItemName) Then
                    TempValue = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If (Append) Then
                        ' Append concatenates onto the old value, so "A" plus "B" stores "AB".
                        ColnEntVar(i).Add(TempValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            ' Returns the value of the first element with the given name, or "" when the name is
            ' absent or the collection has not been built.
            FnRtnColValue = ""
            Dim i As Integer
            If Not (IsNothing(ColnEntVar)) Then
                For i = 0 To UBound(ColnEntVar)
                    If (ColnEntVar(i).Item("NAME") = ItemName) Then
                        Return ColnEntVar(i).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Msg Show Method"
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim intCount As Integer
            Dim ErrNode As XmlNode
            Dim XDoc As New XmlDocument
            ' Callers upper-case both the XML and the type name, so element names are matched in
            ' upper case under the ERRMSG root.
            XDoc.LoadXml(StrXML)
            ErrNode = XDoc.SelectSingleNode("ERRMSG")
            intCount = ErrNode.SelectNodes(MsgType).Count
            ' The result stays False unless at least one child of that name exists.
            If (intCount > 0) Then FnIsMsgTypeExist = True
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            ' Reads button type, default focus and default event from MSGBOXSET into the ByRef
            ' arguments.
            Dim ErrNode As XmlElement = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = ErrNode.Item("BTNTYPE").InnerText
            StrDefFocus = ErrNode.Item("DEFFOCUS").InnerText
            StrDefEvent = ErrNode.Item("DEFEVENT").InnerText
            ErrNode = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrDefEvent As String
        Dim StrDefFocus As String
        Dim StrMsgBoxType As String
        Try
            Dim strScript As String
            Dim StrScrType As String
            Dim StrErrNode As XmlNode
            Dim DetXmlDoc As New XmlDocument
            DetXmlDoc.LoadXml(StrRtnErrMsg)
            StrErrNode = DetXmlDoc.SelectSingleNode("ERRMSG")
            ' Message-box settings sent by the server take priority; otherwise "E", "PB" and "Z"
            ' default to "ok", and other actions leave the three values empty in the script.
            If (StrErrNode.SelectNodes("MSGBOXSET").Count > 0) Then
                FnMsgBoxSettings(DetXmlDoc, StrMsgBoxType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "E", "PB", "Z"
                        StrMsgBoxType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                End Select
            End If
            strScript = "<SCRIPT language='javascript'>FnDispMsg('" & StrRtnErrMsg & "','','','" & StrMsgBoxType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "');"


            ' A PROCESS message after a toolbar action also calls FnAfterTBaction; a VALIDATIONS
            ' message resets ToolTxt to the previous action and rebuilds the toolbar, so a failed
            ' action does not leave the toolbar in its new state.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                If (Me.ViewState("ScrType") <> Nothing) Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    StrScrType = "N"
                End If
                HdnScrType.Value = Trim(StrScrType)
                strScript += "FnAfterTBaction('" & Trim(StrScrType) & "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If (Me.ViewState("ScrType") <> Nothing) Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    StrScrType = "N"
                End If
                HdnScrType.Value = Trim(StrScrType)
                strScript += "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
            End If
            strScript += "</SCRIPT>"
            Page.RegisterStartupScript("ErrorMsg", strScript)

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Screen session initialisation "
    ''' <summary>
    ''' Fields are 1-based, so "M1|S1|Path|R" with 2 gives "S1" and with 4 gives "R"; a position
    ''' past the last field gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim ValList(4) As [String]
        Try
            ValList = Split(Value, "|")
            If ValList.Length >= ForMenuOrScreenOrPathOrRights Then
                Return ValList(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnInitScrSessions()
        Try
            ' Each of the four fields comes from its query string parameter (MID, SCR, MPT, ACR)
            ' when present, otherwise from the previous hidden value; hidden "X|Y|P|R" with MID=M1
            ' and SCR=S1 gives "M1|S1|P|R".
            Dim StrScrCalled As String = HdnPageQryStrVal.Value
            If (Request.QueryString("MID") <> "") Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrScrCalled, 1) & "|"
            End If
            If (Request.QueryString("SCR") <> "") Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrScrCalled, 2) & "|"
            End If
            If (Request.QueryString("MPT") <> "") Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrScrCalled, 3) & "|"
            End If
            If (Request.QueryString("ACR") <> "") Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrScrCalled, 4)
            End If
            If Not (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "") Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
            ' A ReportId parameter becomes the report code held in the session.
            If (Request.QueryString("ReportId") <> "") Then
                StrReportId = Request.QueryString("ReportId")
                Session("evRptCode") = StrReportId
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region
#Region "Framework Control changes Return Value"
    'Returns value True or False for a CheckBox
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        ' Maps a checked control to "Y" and an unchecked one to "N".
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region


    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only "Y" checks the control; any other value unchecks it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Format Value for DB"

    Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try

            ' DBNull becomes "" for "String" and 0 for the named numeric types; other types and
            ' non-null values pass through.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If

                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            ' Line breaks are then removed and the result trimmed, so " A" & vbCrLf & "B " becomes
            ' "AB" and a numeric DBNull becomes "0".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
#Region "UIEventMethods"
    Private Function FnGetItAction()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' A GetIt hand-over is applied only when both the saved mode and the "CALLED" string
            ' exist for this screen.
            If (Not Session(StrScrId & "PrntTlBarAXN") Is Nothing) Then
                If (Not Session(StrScrId & "CALLED") Is Nothing) Then
                    FnChangeColValues("evOprtnTag", Session(StrScrId & "PrntTlBarAXN"))
                    ProcRetKeyFldValFrmSes(Session(StrScrId & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "OM RELATED FUNCTIONS"

#Region " OM Related sub-Routines "
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            ' Builds one client call per task row with a non-empty CTLID, lower-casing the flags,
            ' such as "FnTaskGroupsProp('TXTBrID','n','y','','','')" followed by a line break.
            For i As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)

                    Dim ctlid As String = ""
                    Dim strEnable As String
                    Dim strVisible As String
                    Dim strReadOnly As String
                    Dim strHide As String
                    Dim strClear As String
                    Dim strFocCtrl As String
                    ctlid = Trim(FnChkDBNull(.Item("CTLID"), "String"))
                    strEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))
                    strVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))
                    strReadOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))
                    strHide = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))
                    strClear = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))
                    strFocCtrl = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))

                    If (ctlid <> "") Then
                        FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & ctlid & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strHide & "','" & strClear & "')" & vbCrLf
                        If (strFocCtrl <> "") Then
                            ' When several rows name a focus control, the last one is kept.
                            Me.ViewState("FocusToCtrl") = strFocCtrl
                        End If
                    End If

                End With
            Next
            ' With no usable rows the result stays Nothing, which the caller's comparison with ""
            ' treats as empty.
            Return FnOMTaskGroupsProp
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            ' Nothing is registered when no task row names a control.
            Dim strTaskGroup As String = FnOMTaskGroupsProp(dsFlds)
            If (strTaskGroup <> "") Then
                ' The script is kept in ViewState under both keys so PreRender can re-register it
                ' on later postbacks.
                If IsStartupScriptRegistered("OMTask") = False Then
                    Me.ViewState("OMTaskGroup") = strTaskGroup
                    ProcRegStartOMTask(strTaskGroup)
                Else
                    Me.ViewState("OMTaskGroup") = strTaskGroup
                    ProcRegStartOMTask(strTaskGroup, True)
                End If

                If (Me.ViewState("FocusToCtrl") <> Nothing) Then SetFocus(Me.ViewState("FocusToCtrl"))
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            'Assign values to Captions
            Dim blnCtlWritten As Boolean
            blnCtlWritten = False
            ' An empty or missing resource value falls back to the literal caption, because VB
            ' compares Nothing and "" as equal.
            If (ResValue <> Nothing) Then
                Dim CtlNode As XmlNode
                Dim CtlNodeLst As XmlNodeList
                Dim strCtlName As String
                strCtlName = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                CtlNode = xmlDoc.SelectSingleNode(strCtlName)
                If Not IsNothing(CtlNode) Then
                    CtlNodeLst = CtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If CtlNodeLst.Count > 0 Then
                        ' The caption XML is updated only when the named Table entry has a
                        ' PageCtlCaption; the label text returned matches whichever value was
                        ' used.
                        CtlNodeLst.Item(0).InnerText = ResValue
                        blnCtlWritten = True
                    End If
                End If
            End If
            If (blnCtlWritten) Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnAssgnSessValFrmOM()
        Try
            'I.Session Variables Assignment from OM
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim SessionString() As [String]
                SessionString = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim i As Integer
                For i = 0 To SessionString.Length - 1
                    If SessionString(i) <> "" Then
                        Dim SessionValue() As [String] = New String(2) {}
                        SessionValue = FnSplit(SessionString(i), "|")
                        ' Pairs with an empty name are skipped.
                        If SessionValue(0) <> "" Then Session(SessionValue(0)) = SessionValue(1)
                    End If
                Next
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region " OM Related Functions "


    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim ValueArray() As [String]
            ValueArray = Split(Value, Splitter)
            Return (ValueArray)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Only CBOOptionType has a control-specific task: re-filling the report list for the
            ' current menu id.
            Select Case CtlID
                Case "CBOOptionType"
                    FnFillcombo(CBOOptionType, str_GblMnuId)
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            ' The current selection is remembered, the list rebuilt with "<Select>" and an empty
            ' value first, and the old value selected again; on the first fill that value is "",
            ' which selects "<Select>".
            Dim strspace As String = "<Select>"
            Dim code As String = ""
            Dim strresult As DataSet
            Dim listitemcount As Integer

            Dim sLstVal As String = ""

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())

            ' The list comes from FnRtnListItem for the given purpose, here the menu id, with the
            ' current environment and dataset serialized alongside.
            strresult = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            If Not IsNothing(ctrlName.SelectedItem) Then
                strspace = ctrlName.SelectedItem.Text
                code = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If (strresult.Tables.Count > 0) Then
                Dim tempTable As DataTable
                tempTable = strresult.Tables(0)
                If (tempTable.Rows.Count > 0) Then
                    For listitemcount = 0 To tempTable.Rows.Count - 1
                        ' With two or more columns, column 0 is the text and column 1 the value;
                        ' with one column it is both.
                        If tempTable.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(tempTable.Rows(listitemcount)(0), tempTable.Rows(listitemcount)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(tempTable.Rows(listitemcount)(0), tempTable.Rows(listitemcount)(0)))
                        End If
                    Next
                End If
                tempTable = Nothing
            End If
            ' The remembered value must still be in the new list for this selection to succeed.
            ctrlName.Items.FindByValue(FnChkDBNull(code, "String")).Selected = True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim KeyArr() As String
            Dim i As Integer
            Dim TBarAXN As String
            ' Positions 3 to 6 of the hand-over string fill operating branch, from-date, report
            ' option and as-on date in that order; a shorter string fills only the positions it
            ' has.
            KeyArr = Split(KeyWords, StrSeperator)
            For i = 3 To KeyArr.Length - 1
                Select Case i
                    Case 3
                        HDNOprBrID.Value = KeyArr(3).ToString
                    Case 4
                        TTDFromDate.Text = KeyArr(4).ToString
                    Case 5
                        CBOOptionType.ClearSelection()
                        CBOOptionType.Items.FindByValue(KeyArr(5).ToString).Selected = True
                    Case 6
                        TTDAsOnDate.Text = KeyArr(6).ToString
                End Select
            Next
            ' Position 2 is the mode: "E" re-runs Execute with the restored keys, any other mode
            ' clears the form with "L", and a string with fewer than two parts sets "Z".
            If KeyArr.Length > 1 Then
                TBarAXN = KeyArr(2)
                If TBarAXN = "E" Then
                    ToolTxt.Value = KeyArr(2)
                Else
                    ToolTxt.Value = "L"
                End If
                FnToolbarActions(ToolTxt.Value, True)
            Else
                ToolTxt.Value = "Z"
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "OM Standard Macro Functions"

#Region "OM Pattern 1"

    Function FnInitDataset()
        Try
            ' Builds DETAIL with one row in each of its three tables; columns are added after the
            ' row, so every field starts as DBNull, which is why reads go through FnChkDBNull.
            dsFlds = New Data.DataSet
            Dim dRow As Data.DataRow
            Dim dColns As Data.DataColumnCollection

            dsFlds.DataSetName = "DETAIL"
            'Adding TBLCONTROL
            dsFlds.Tables.Add("TBLCONTROL")
            dRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)
            dColns = dsFlds.Tables("TBLCONTROL").Columns

            With dColns
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("DBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("OptionType", System.Type.GetType("System.String"))
                .Add("AsOnDate", System.Type.GetType("System.String"))
                .Add("FromDate", System.Type.GetType("System.String"))
                .Add("ToDate", System.Type.GetType("System.String"))
                .Add("AcctID", System.Type.GetType("System.String"))
                .Add("PrdID", System.Type.GetType("System.String"))

            End With


            'Added TBLCONTROLDEF
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRow)

            dColns = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dColns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With

            'Added TBLOMTASK
            dsFlds.Tables.Add("TBLOMTASK")
            dRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dRow)
            dColns = dsFlds.Tables("TBLOMTASK").Columns
            With dColns
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnAssignToDataset()
        Try
            'Added TBLCONTROL
            Dim dControlRow, dDefRow, dTaskRow As DataRow
            ' A missing row is added before writing, because the code always reads and writes row
            ' 0.
            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                dControlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dControlRow)
            End If
            ' Copies every parameter control into row 0 so the outgoing message carries the
            ' current form values.
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("DBrID") = DTXTBrID.Text
                .Item("BrID") = TXTBrID.Text
                .Item("OptionType") = CBOOptionType.SelectedItem.Value
                .Item("AsOnDate") = TTDAsOnDate.Text
                .Item("AcctID") = TXTAcctID.Text
                .Item("FromDate") = TTDFromDate.Text
                .Item("ToDate") = TTDToDate.Text
                .Item("PrdID") = TXTPrdID.Text
            End With

            'Added TBLCONTROLDEF
            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                dDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dDefRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            'Added TBLOMTASK
            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                dTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dTaskRow)
            End If
            ' The task table is blanked so the request carries no leftover task instructions.
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnRetriveFromDs()
        Try
            ' Record status and last-modified details come from the environment collection the
            ' server returned.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim dControlRow, dDefRow, dTaskRow As DataRow
            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                dControlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dControlRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                ' Clearing first avoids two selected items when the stored value is selected; the
                ' stored value must exist in the list.
                CBOOptionType.ClearSelection()
                CBOOptionType.Items.FindByValue(FnChkDBNull(.Item("OptionType"), "String")).Selected = True
                TTDAsOnDate.Text = FnChkDBNull(.Item("AsOnDate"), "String")
                TTDFromDate.Text = FnChkDBNull(.Item("FromDate"), "String")
                TTDToDate.Text = FnChkDBNull(.Item("ToDate"), "String")
                TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
            End With

            'Added TBLCONTROLDEF
            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                dDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dDefRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                dTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dTaskRow)
            End If
            ' Applying the returned task rows registers the client script that sets control states
            ' and focus.
            FnGetOMTaskGroup(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnClearCtls()
        Try
            ' Empties every parameter control and hidden definition field, matching what
            ' FnClearDataset does to the dataset.
            HDNOprBrID.Value = ""
            TXTBrID.Text = ""
            DTXTBrID.Text = ""
            TTDFromDate.Text = ""
            TTDToDate.Text = ""
            TXTAcctID.Text = ""
            TXTPrdID.Text = ""
            CBOOptionType.ClearSelection()
            TTDAsOnDate.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnFocusToFirstCtl()
        Try
            ' Focus is set on TXTBrID, gated on TTDFromDate being enabled.
            If (TTDFromDate.Enabled) Then SetFocus("TXTBrID")
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            ' With SetXml True, copies the named cell of row 0 in the given table into Hdnxml;
            ' False does nothing.
            If (SetXml = True) Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnClearDataset()
        Try
            Dim dControlRow, dDefRow, dTaskRow As DataRow
            ' Resets every field in row 0 of each table to "", adding the row first if the table
            ' is empty.
            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                dControlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dControlRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("OptionType") = ""
                .Item("AsOnDate") = ""
                .Item("FromDate") = ""
                .Item("ToDate") = ""
                .Item("AcctID") = ""
                .Item("PrdID") = ""


            End With

            'Added TBLCONTROLDEF
            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                dDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dDefRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            'Added TBLOMTASK
            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                dTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dTaskRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnExecuteValues() As Object
        Try
            ' Serializes controls and environment, sends them with FnSetToDB, then parses the
            ' response back into ColnEntVar, dsFlds and StrRtnErrMsg using the schema; res(0) is
            ' the status, "-1" meaning success.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim res() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(res(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return res(0)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnPrintValues() As Object
        Try
            ' Same call and parsing as FnExecuteValues; the operation tag set by FnToolbarActions
            ' tells the two apart on the server.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim res() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(res(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return res(0)
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "FnUIEventRtnFuncs"
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            ' Like FnExecuteValues, but also names the control and event so the server can run
            ' that event's logic.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            Dim res() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(res(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return res(0)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Page Initialisation"
    Function FnPageInitFuncs() As String
        Try
            ' Unlike the other calls it does not copy controls into dsFlds first; it sends the
            ' dataset as FnInitDataset built it.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())

            Dim res() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(res(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return res(0)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "TaskGroups"
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim TaskGrp() As [String]
        Dim CtrlsCnt, i As Integer
        Try
            ' Task names are pipe-separated; with a function name "A|B" becomes
            ' "FnExecuteTasks('A');FnExecuteTasks('B');", and with an empty name each task is
            ' passed to FnExeCuteServerTasks instead.
            TaskGrp = Split(Value, "|")
            CtrlsCnt = TaskGrp.Length - 1
            For i = 0 To CtrlsCnt
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & TaskGrp(i) & "');"
                Else
                    FnExeCuteServerTasks(TaskGrp(i))
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The task list is the evTaskName value the last server response put in the
            ' environment collection; an empty list registers nothing.
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If (Me.ViewState("ScrTaskName") <> "") Then
                Dim StrOMGrpsScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                ' A call from PreRender uses the "DefaultExecuteTask" key so it does not collide
                ' with a script already registered as "ExecuteTask".
                If Not IsFromPB Then
                    Page.RegisterStartupScript("ExecuteTask", StrOMGrpsScript)
                Else
                    Page.RegisterStartupScript("DefaultExecuteTask", StrOMGrpsScript)
                End If
                FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                ' The collection is stored again after the server-side tasks run.
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "XML For Caption"
    Function FnXMLforCaption() As String
        Try
            ' Default captions for five controls; ProcAsgnValToCaptn replaces PGCaption, BrID,
            ' AsOnDate and OptionType from resources when present, while OprBrID keeps this text.
            Return "<DETAIL>" & _
                    "  <Table>" & _
                    "    <PageCtlName>AsOnDate</PageCtlName>" & _
                    "    <PageCtlCaption>As On Date</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>BrID</PageCtlName>" & _
                    "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprBrID</PageCtlName>" & _
                    "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptionType</PageCtlName>" & _
                    "    <PageCtlCaption>Option Type</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PGCaption</PageCtlName>" & _
                    "    <PageCtlCaption>Trial Balance Report</PageCtlCaption>" & _
                    "  </Table>" & _
                    "</DETAIL>"
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#End Region

    ''' <summary>
    ''' Receives each task name from FnSplitTaskGrp when no client function name is given.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

#End Region

#End Region

End Class
