Imports System.Xml
Imports System.Web.UI.WebControls

Public Class UL_FAS_RptLedger_Rpt
    Inherits System.Web.UI.Page

#Region "Object Declarations..."

    Dim objOMan As New WELNONO.OM_Reports.OM_Report
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Delimiter fetched once per request from clsUIFunctions. FnGetIt joins the parts of a
    ''' screen's CALLED session entry with it, and ProcRetKeyFldValFrmSes splits them apart again,
    ''' so both sides rely on this same value.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim strlang As String
    Private dsXML As New DataSet
    ''' <summary>
    ''' Empty ERRMSG envelope passed as the message argument each time ColnEntVar and dsFlds are
    ''' turned into XML for objOMan by FuncSetXMLString.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Passed to FnSetToDB on each execute. It is set to True only in the btnHdnErrMsg handler when
    ''' the user answers the message box with Y, so the repeated toolbar action is submitted with
    ''' overrides allowed.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    ''' <summary>
    ''' StrRtnErrMsg holds the ERRMSG XML from the menu check in Page_Load or from objOMan replies.
    ''' FnShowMsgPage parses this XML and embeds it in the message script.
    ''' </summary>
    Private StrRtnErrMsg, StrReportId, StrXmlCaption As String
    Private StrDetXmlSchema As String
    ''' <summary>
    ''' Working dataset named DETAIL with the tables TBLCONTROL, TBLCONTROLDEF and TBLOMTASK, each
    ''' used through row 0. FnInitDataset builds it on first load. Between requests it is kept in
    ''' session under the screen-id prefix, and it is exchanged with objOMan on every server call.
    ''' </summary>
    Private dsFlds As DataSet
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Entity variables. Each slot is a Collection holding the value under key INNERTEXT and the
    ''' variable name under key NAME. They are read and written through FnRtnColValue and
    ''' FnChangeColValues, and kept in session under the screen-id prefix.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private blnHasChildPage As Boolean = False
    Private StrOpenPageName As String = "UL_FAS_RptLedger_View.aspx"
    Private StrAddPageName As String = "UL_FAS_RptLedger_Add.aspx"

#End Region

#Region " Web Form Designer Generated Code "

   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

   End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Page Events..."

#Region "Page Init"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' A failure is published and turned into a localized message in Session("TTErrMsg")
            ' using strlang, then the user is redirected to the shared error page. Every event
            ' handler in this class closes with the same pattern.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A client-side timer calls FnSessionEnded when the server session would expire.
            ' Session.Timeout is in minutes, so a 20-minute timeout gives 20 * 60 * 1000 = 1200000
            ' milliseconds.
            Dim StrJavaScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrJavaScript)

            ' Without a logged-in user id nothing else can run, so the page only emits a script
            ' that sends the browser to the login page.
            If Session("evUsrId") = "" Then
                Dim StrCScript As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrCScript)
                Exit Sub
            End If
            ' On first load the menu id, screen id, menu path and access rights are joined into
            ' HdnPageQryStrVal. Every later FnRetPageHdnVal call and every screen-prefixed session
            ' key depends on this step running first.
            If Not IsPostBack Then
                Call FnInitScrSessions()
            End If
            Session("UNQID") = Session.SessionID
            ' Checks that the user may open this menu. It passes the menu id (part 1 of the hidden
            ' value), the formatted date followed by two spaces and the time of day, the branch
            ' and the job role.
            Dim Result() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                         Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, _
                                         Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' Any result other than "-1" means access is refused and Result(1) holds the message.
            ' Setting IsFromPostBack makes a later non-Y reply in btnHdnErrMsg send the user to
            ' the parent menu.
            If Result(0) <> "-1" Then
                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = Result(1)
                Call FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' A screen type handed over in session is used once. It is moved into ViewState and
            ' the hidden field, then cleared in session so the next page that reads it does not
            ' pick it up.
            If Session("evScrType") <> Nothing And Not (Trim(Session("evScrType")) = "") Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                Me.HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

            ' Restores this screen's entity array before any entity value is read. If nothing is
            ' stored yet, a fresh array is built.
            Call GetEntColFrmStorage()
            ' After language and banner dates are refreshed, the task-group script saved in
            ' ViewState is registered again. Startup scripts are not kept across postbacks, so
            ' this keeps the control states applied on every request.
            Call ProcRefreshSessions()
            'Trigger Operation Anchor Tasks
            If Me.ViewState("OMTaskGroup") <> Nothing Then Call ProcRegStartOMTask(ViewState("OMTaskGroup"))
            If Not IsPostBack Then
                ' First-load order matters: the dataset and entity array are built before the
                ' captions, the schema and the page-init call use them.
                Call FnInitDataset()

                Call procInitEntVar()
                Call ProcAsgnEntValues()
                ' The default caption XML is overwritten with resource-file captions by
                ' ProcAsgnValToCaptn. The final XML goes to objOMan and to ViewState so postbacks
                ' can restore it without rebuilding.
                Me.StrXmlCaption = FnXMLforCaption()
                Dim xmlDoc As XmlDocument
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                Call ProcAsgnValToCaptn(xmlDoc)
                Me.StrXmlCaption = xmlDoc.InnerXml
                Me.objOMan.ScrXmlCaption = Me.StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                ' The schema of the newly built dataset is saved in ViewState. FuncGetXMLString
                ' receives it on every later call, together with objOMan's reply, to read the
                ' reply back into dsFlds.
                Me.StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = Me.StrDetXmlSchema
                ViewState("StrDetXmlSchema") = Me.StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                'Fill Combo
                Call FnFillcombo(CBOFromMonth, "FASLdgr")
                ' Both month lists are filled before FnRetriveFromDs runs, because that method
                ' selects stored values with FindByValue and needs the items to exist.
                Call FnFillcombo(CBOToMonth, "FASLdgr")


                ' The GetIt and Parent handlers set BtnTriggered before navigating. It is read and
                ' removed here on first load, so it takes effect only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        ' GetIt path: if this screen was opened with a mode and key fields
                        ' (PrntTlBarAXN and CALLED for this screen id), FnGetItAction replays the
                        ' requested toolbar action.
                        Call FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        ' Parent/Up path: restores this screen's stored entity array and dataset,
                        ' runs the pending tasks and refills the controls. It then replays the
                        ' toolbar action saved under PrntTlBarAXN without writing a new audit
                        ' entry.
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Call FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        Call GetEntColFrmStorage()
                        Call GetDsfldsFrmSession()
                        ' The restored dataset is also held under the unprefixed key Dsflds. It is
                        ' read back into dsFlds after the toolbar action and then removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        Call FnExecuteTask()
                        Call FnRetriveFromDs()

                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        Call FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        Call FnRetriveFromDs()
                    End If
                End If

                ' Page-init call to objOMan. "-1" means no messages, and the controls are filled
                ' from the returned dataset. Any other value shows the messages using the first
                ' character of evOprtnTag, which is Z on a fresh entity array, and sets
                ' IsFromPostBack so a non-Y reply goes to the parent menu.
                Dim Result1 As Object = FnPageInitFuncs()
                If Result1 <> "-1" Then
                    ViewState("IsFromPostBack") = "True"
                    Call FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1))
                    Exit Sub
                Else
                    Call FnRetriveFromDs()
                End If


                ' Keeps the first-load task group separately from the OMTaskGroup value that later
                ' events replace.
                ViewState("DefaultOMTask") = ViewState("OMTaskGroup")

                Call FnFocusToFirstCtl()
            Else
                ' Postback path: page fields start empty on each request, so the schema and
                ' caption XML come back from ViewState and the entity array and dataset come back
                ' from session.
                Me.StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                Me.StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = Me.StrXmlCaption
                objOMan.ScrXmlSchema = Me.StrDetXmlSchema
                Call GetEntColFrmStorage()
                Call GetDsfldsFrmSession()
            End If

            ' At the end of every load the entity array and dataset are saved under the screen-id
            ' prefix, so event handlers and later requests see the same state.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Page PreRender"
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            ' The prefix is the screen id, part 2 of HdnPageQryStrVal.
            Dim Prefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On first render, the hand-over keys that GetIt wrote for this screen are
                ' dropped, so they apply to a single load only.
                If Not Session(Prefix & "PrntTlBarAXN") Is Nothing Then Session.Remove(Prefix & "PrntTlBarAXN")
                If Not Session(Prefix & "CALLED") Is Nothing Then Session.Remove(Prefix & "CALLED")
            End If
            'Trigger Operation Anchor Tasks
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                ' If no event registered task scripts during this request, the tasks named in
                ' evTaskName are registered again under the alternate key DefaultExecuteTask.
                Call FnExecuteTask(True)
            End If
            Dim StrCScript As String
            ' Every response ends with a call to fnOnProcessEnd in the browser.
            StrCScript = "<script language=JavaScript>"
            'Call registration of onProcessHide function
            StrCScript = StrCScript + "fnOnProcessEnd();<"
            StrCScript = StrCScript + "/script>"
            RegisterStartupScript("OnProcessEnd", StrCScript)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#End Region

#Region "Control Events..."

#Region "Toolbar Actions"
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' ToolTxt carries the toolbar letter pressed in the browser. FnToolbarActions handles
            ' L, P and E.
            Call FnToolbarActions(ToolTxt.Value.Trim)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim StrUIEventTask As Object
        Dim StrScript As String
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' Sends the current form values to objOMan as the ServerClick event of btnHidden.
            StrUIEventTask = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' A result other than "-1" means there are messages. The value "True#btnHidden" lets
            ' the message-box reply handler put focus back on btnHidden, and the task group from
            ' the returned dataset is applied.
            If StrUIEventTask <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                Call FnShowMsgPage(Me.ToolTxt.Value.Trim)
                'setting the Tasks of OMTaskGroup
                Call FnGetOMTaskGroup(dsFlds)

                Exit Sub
            End If
            ' On success the controls are refilled from the returned dataset and the session
            ' values requested by objOMan are written. Any evOMSplValue text is registered
            ' unchanged as a startup script.
            FnRetriveFromDs()
            'Assigining the values which come from OM to session
            Call FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                StrScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrScript)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#Region "Parent Button"
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try

            ' Registers the script that opens the parent menu and sets BtnTriggered to BtnParent.
            ' A screen's Page_Load, such as the one here, reads this flag on its next first load.
            Call ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Close Button"
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Registers a script that opens the top menu, using the same link building as the
            ' parent button.
            Call ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "GetIt Click"
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            '*** Get It ***
            Call FnGetIt()
            '***************
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Server Events"


    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim strTypeMsg As String, arTaskParts() As String

        Try
            ' HdnErrMsgvalue holds the user's message-box answer. Y repeats the interrupted
            ' toolbar action with overrides allowed; any other answer undoes it according to where
            ' the message came from.
            strTypeMsg = HdnErrMsgvalue.Value
            If strTypeMsg = "Y" Then
                'While processing from UI allow overrides
                blnAllowOverride = True
                ' The operation tag is set back to the action saved before the message. The action
                ' then runs again with blnFrmShowMsg True, so no second audit row is written.
                Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                Call FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Reset so that a later reply is not read as another Y.
                HdnErrMsgvalue.Value = ""
            Else
                'Here After showing messages we have to take necessary actions depending upon source of action that raised messagebox
                If ViewState("IsFromPostBack") = "True" Then
                    ' Messages raised during Page_Load (menu check or page init) cannot be
                    ' continued, so the user is sent to the parent menu.
                    Call ProcBtnUp()
                    ViewState("IsFromPostBack") = "False"
                Else
                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        ' IsFromEvent has the form flag#control. For example, True#btnHidden
                        ' splits into True and btnHidden; True is stored again and focus is
                        ' registered on btnHidden.
                        arTaskParts = ViewState("IsFromEvent").Split("#")
                        Select Case arTaskParts.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = arTaskParts(0)
                            Case 2
                                ViewState("IsFromEvent") = arTaskParts(0)
                                Call SetFocus(arTaskParts(1))
                        End Select
                    End If
                    ' When the messages did not come from a server-click event, the controls are
                    ' refilled from the dataset, and the operation tag and the toolbar go back to
                    ' the previous action.
                    If ViewState("IsFromEvent") <> "True" Then
                        'If raised from btn double click event then change to previous toolbar action
                        FnRetriveFromDs()
                        Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                        ToolTxt.Value = ViewState("PreTBAction")
                        Call FnChangeToPreTBAction()
                    Else
                        ' Messages from an event need no undo, so only the flag is cleared.
                        ViewState("IsFromEvent") = "False"
                    End If

                End If

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#End Region

#Region "Function Actions"
#Region "Perform action based on toolbar"
    ''' <summary>
    ''' Central toolbar dispatcher. blnFrmShowMsg is True when an action is replayed after a message
    ''' box, a parent return or GetIt, and in that case no audit entry is written.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            ' Stores the last character of the current operation tag, so it can be restored after
            ' an execute or when the user cancels a message.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Select Case Action
                ' L records the tag and clears the dataset and the controls.
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    Call FnChangeColValues("evOprtnTag", Action)
                    Call ProcClearAction()
                ' P only records the operation tag; no server call is made here.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    Call FnChangeColValues("evOprtnTag", Action)
                ' E runs the report request and then resets the tag to the previous action, so the
                ' tag reads E only during the call.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    Call FnChangeColValues("evOprtnTag", Action)
                    Call ProcExecuteAction()
                    Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
            End Select
            ' State is saved for every action, including letters not listed above.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "UserDefined Funtions..."

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
            ' Releases the page-level references at the end of the request; nothing reads them
            ' afterwards.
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


    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 24 gives 25 slots, indices 0 to 24. FnChangeColValues and
            ' FnRtnColValue scan all of them by name.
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
            ' Menu id, screen id and access rights come from parts 1, 2 and 4 of HdnPageQryStrVal,
            ' so this must run after FnInitScrSessions has filled it.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as Z. FnShowMsgPage treats Z like E and PB and gives the message
            ' box ok settings.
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
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ' evRptCode copies the session value that FnInitScrSessions sets from the ReportId
            ' query string.
            ColnEntVar(18).Add(Session("evRptCode"), "INNERTEXT")
            ColnEntVar(18).Add("evRptCode", "NAME")
            ColnEntVar(19) = New Collection
            ' evOMSplValue and evOMSessionValue start empty and are filled from objOMan replies.
            ' The btnHidden handler reads them after an event.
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
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' to redirect the page to parent page 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnUp()
        Dim StrLnkOpenPg, StrLnkAddPg As String
        Dim MnuType As String

        Try
            Dim dsMenuLinks As New DataSet

            ' Looks up the parent menu entry. The request key is built from the screen id, the
            ' user id and the time of day, followed by the menu id, user and job role. The first
            ' row of the first table is used.
            dsMenuLinks = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))

            If dsMenuLinks.Tables.Count > 0 Then
                Dim drUpDetl As DataRow
                drUpDetl = dsMenuLinks.Tables(0).Rows(0)


                Dim StrSibling, StrParentHdn As String
                ' The hidden value is swapped to the parent's MId|ScrId|MenuPath|AccessRights only
                ' so FnRetPageHdnVal can read the parent's parts for the link. It is put back
                ' afterwards.
                StrParentHdn = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = FnChkDBNull(drUpDetl("MId"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("ScrId"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("MenuPath"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("AccessRights"), "String")

                StrLnkOpenPg = FnChkDBNull(drUpDetl("link"), "String")
                MnuType = FnChkDBNull(drUpDetl("MnuType"), "String")
                ' Menu type M links without parameters; other types get ACR, MID, SCR and MPT. For
                ' example, link X.aspx with rights RW, menu 10, screen S5 and path A gives
                ' X.aspx?ACR=RW&MID=10&SCR=S5&MPT=A.
                If MnuType = "M" Then
                    StrLnkAddPg = StrLnkOpenPg
                Else
                    StrLnkAddPg = StrLnkOpenPg & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                Me.HdnPageQryStrVal.Value = StrParentHdn

                drUpDetl = Nothing

                ' FnLinkUp in the browser performs the navigation.
                StrSibling = "<SCRIPT language='javascript'>FnLinkUp('" & StrLnkAddPg & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", StrSibling)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' to redirect the page to top menu 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnClose()
        Dim StrLnkOpenPg, StrLnkAddPg As String
        Dim MnuType As String
        Try
            Dim dsMenuLinks As New DataSet

            ' Same flow as ProcBtnUp, but with the top-menu lookup and the CloseMenu script key.
            dsMenuLinks = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))

            If dsMenuLinks.Tables.Count > 0 Then
                Dim drUpDetl As DataRow
                drUpDetl = dsMenuLinks.Tables(0).Rows(0)


                Dim StrSibling, StrParentHdn As String
                StrParentHdn = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = FnChkDBNull(drUpDetl("MId"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("ScrId"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("MenuPath"), "String") + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(drUpDetl("AccessRights"), "String")

                StrLnkOpenPg = FnChkDBNull(drUpDetl("link"), "String")
                MnuType = FnChkDBNull(drUpDetl("MnuType"), "String")
                If MnuType = "M" Then
                    StrLnkAddPg = StrLnkOpenPg
                Else
                    StrLnkAddPg = StrLnkOpenPg & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                Me.HdnPageQryStrVal.Value = StrParentHdn

                drUpDetl = Nothing

                StrSibling = "<SCRIPT language='javascript'>FnLinkUp('" & StrLnkAddPg & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrSibling)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "Operation  Procedure"
    Private Sub AsgnEntColintoStorage()
        Try
            Dim Prefix As String
            ' Session keys are prefixed with the screen id, so different screens in one session
            ' keep separate entity arrays and datasets.
            Prefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Prefix & "EntColl") Is Nothing Then
                Session.Add(Prefix & "EntColl", ColnEntVar)
            Else
                Session(Prefix & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub GetEntColFrmStorage()
        Try
            Dim Prefix As String
            Prefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' If no entry is stored (first visit, or the key was removed), a fresh entity array is
            ' built, so later scans always have an array to work on.
            If Session(Prefix & "EntColl") IsNot Nothing Then
                ColnEntVar = CType(Session(Prefix & "EntColl"), Collection())
            Else
                Call procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim Prefix As String
            Prefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Prefix & "Dsflds") Is Nothing Then
                Session.Add(Prefix & "Dsflds", dsFlds)
            Else
                Session(Prefix & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub GetDsfldsFrmSession()
        Try
            Dim Prefix As String
            Prefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' If nothing is stored, dsFlds keeps its current value for this request.
            If Session(Prefix & "Dsflds") IsNot Nothing Then dsFlds = CType(Session(Prefix & "Dsflds"), DataSet)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' To Refresh the session values from the database
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub ProcRefreshSessions()
        Try
            ' strlang selects resource captions and error texts. It uses the browser language when
            ' present and otherwise the branch default language.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = CType(Session("evUsrBrwLang"), String)
            Else
                strlang = CType(Session("evBrDefLangId"), String)
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' //to assign values from sessions to protection strip labels
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcAsgnEntValues()
        Try
            ' The hidden fields and banner labels come from the hidden-value parts and the login
            ' session values.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = CType(Session("evCmpName"), String)
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcExecuteAction()
        Dim ResultArr As Object, DrCntl As DataRow
        Try
            ' FnExecuteValues returns "-1" on success; otherwise the returned messages are shown
            ' and no report is opened.
            ResultArr = FnExecuteValues()
            If ResultArr <> "-1" Then
                Call FnShowMsgPage(Me.ToolTxt.Value.Trim)
            Else
                ' On success the report address is the URL column of TBLCONTROLDEF row 0, as
                ' refreshed from objOMan's reply, and it is opened in a new window.
                DrCntl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                Call ProcGenerateRpt(DrCntl("URL"))
                DrCntl = Nothing
                Call FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try

    End Sub
    Private Sub ProcClearAction()
        Try
            ' The dataset is cleared before the controls, so a later FnRetriveFromDs does not
            ' bring the old values back.
            Call FnClearDataset()
            Call FnClearCtls()
            Call FnFocusToFirstCtl()
        Catch
            Throw
        End Try
    End Sub
#Region "On Button click it changes ToolBar Action with previously clicked action"
    Private Sub FnChangeToPreTBAction()
        Dim StrTBScript, CurScrTB As String

        Try
            ' The screen type defaults to N when none was handed over.
            If ViewState("ScrType") <> Nothing Then
                CurScrTB = ViewState("ScrType")
            Else
                CurScrTB = "N"
            End If
            Me.HdnScrType.Value = Trim(CurScrTB)
            StrTBScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(CurScrTB) & "');objTB.fnChangeTBBtn('" & Trim(CurScrTB) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrTBScript)
        Catch
            Throw
        End Try

    End Sub
#End Region
#Region "Set focus to a specified Control"
    Private Sub SetFocus(ByVal ctrl As String)
        Dim StrScript As String

        Try
            ' RegisterStartupScript ignores a second script with the same key, so within one
            ' request the first SetFocus call wins. A focus set by a task instruction therefore
            ' takes precedence over a later FnFocusToFirstCtl.
            StrScript = "<SCRIPT language='javascript'>document.getElementById('" & ctrl & "').focus() </SCRIPT>"
            RegisterStartupScript("focus", StrScript)
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Display Default On Page Load"
    ''' <summary>
    ''' //to register javascript for default operation anchor tasks
    ''' </summary>
    ''' <param name="strTaskGroup"></param>
    ''' <remarks></remarks>

    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim StrScript As String

        Try
            ' strTaskGroup is already script text, built by FnOMTaskGroupsProp. The two keys let a
            ' second task group be registered in the same request as the one replayed by
            ' Page_Load.
            StrScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim drOMTasks As DataRow
        Dim intCount As Integer

        Try
            ' Every column of every TBLOMTASK row is blanked before the dataset is sent, so
            ' instructions from an earlier reply are not replayed.
            For intCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drOMTasks = dsFlds.Tables("TBLOMTASK").Rows(intCount)
                drOMTasks("CTLID") = ""
                drOMTasks("ENABLE") = ""
                drOMTasks("VISIBLE") = ""
                drOMTasks("READONLY") = ""
                drOMTasks("ROWHIDE") = ""
                drOMTasks("CLEARCTL") = ""
                drOMTasks("FOCUSTOCTRL") = ""
                drOMTasks = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Assign values to captions from resource file"
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim StrName As String

        Try
            Dim nosOfElements As XmlNodeList
            Dim xmlNode As XmlNode
            Dim StrNodeName As String
            For intCNT As Integer = 0 To DView.Count - 1
                StrNodeName = "DETAIL/Table[PageCtlName='" & Mid(CType(DView(intCNT)("Name"), String), StrName.Length + 2) & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrNodeName)
                If Not IsNothing(xmlNode) Then
                    nosOfElements = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If nosOfElements.Count > 0 Then
                        nosOfElements.Item(0).InnerText = CType(DView(intCNT)("Value"), String)
                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Generates the report for the selected conditions"
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim StrScript As String
        Try
            ' Backslashes are doubled for the JavaScript string literal; for example,
            ' Reports\Ledger.aspx becomes Reports\\Ledger.aspx.
            StrReportPath = StrReportPath.Replace("\", "\\")
            StrScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Code for Assigning values from Resource File"
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim StrScrId As String
        Try

            ' Resource keys are the first part of the hidden value, an underscore and the control
            ' name. Each label gets the resource text, or its default caption when no resource
            ' text is found.
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "FAS Ledger Report", "PGCaption", objTdll.FNReadResource(StrScrId & "_PGCaption", strlang, "CAPTION"))
            LTXTToHeadCode.Text = FnAsgnCaptn(xmlDoc, "To Head Code", "ToHeadCode", objTdll.FNReadResource(StrScrId & "_ToHeadCode", strlang, "CAPTION"))
            LTXTFromYear.Text = FnAsgnCaptn(xmlDoc, "From Year", "FromYear", objTdll.FNReadResource(StrScrId & "_FromYear", strlang, "CAPTION"))
            LTXTToYear.Text = FnAsgnCaptn(xmlDoc, "To Year", "ToYear", objTdll.FNReadResource(StrScrId & "_ToYear", strlang, "CAPTION"))
            LTXTFromHeadCode.Text = FnAsgnCaptn(xmlDoc, "From Head Code", "FromHeadCode", objTdll.FNReadResource(StrScrId & "_FromHeadCode", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrScrId & "_BrID", strlang, "CAPTION"))
            LCBOFromMonth.Text = FnAsgnCaptn(xmlDoc, "From Month", "FromMonth", objTdll.FNReadResource(StrScrId & "_FromMonth", strlang, "CAPTION"))
            LCBOToMonth.Text = FnAsgnCaptn(xmlDoc, "To Month", "ToMonth", objTdll.FNReadResource(StrScrId & "_ToMonth", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Function to collect all help values of all text fields"
    'FnGetItcommon is used for Getit functionality
    Private Function FnGetIt()
        Try
            ' The GetIt box text is matched in upper case.
            Dim StrToCheck As String = CType(Request.Form("txtGetIt"), String).ToUpper
            Dim ReturnedColln As New Collection
            ReturnedColln = objUIFunctions.FnGetItCommon(StrToCheck, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))

            ' When nothing matches, focus returns to the GetIt box and nothing else changes.
            If IsNothing(ReturnedColln) Then
                Call SetFocus("txtGetIt")
                Exit Function
            Else
                Session("BtnTriggered") = "btnGetIt"
            End If

            ' HasValues -1 means a target screen was found. Its CALLED entry is the acronym,
            ' screen type, mode and key fields joined by StrSeperator, and its PrntTlBarAXN is the
            ' mode; both keys are prefixed with the target screen id.
            If ReturnedColln("HasValues") = -1 Then
                Dim tmpHdnVal As String
                tmpHdnVal = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = ReturnedColln("MnuId") + "|"
                Me.HdnPageQryStrVal.Value += ReturnedColln("ScreenId") + "|"
                Me.HdnPageQryStrVal.Value += ReturnedColln("MenuPath") + "|"
                Me.HdnPageQryStrVal.Value += ReturnedColln("AccessRights")
                Session(ReturnedColln("ScreenId") & "CALLED") = ReturnedColln("ScrAcronym") + StrSeperator
                Session(ReturnedColln("ScreenId") & "CALLED") += ReturnedColln("ScrType") + StrSeperator
                Session(ReturnedColln("ScreenId") & "CALLED") += ReturnedColln("Mode") + StrSeperator

                Session(ReturnedColln("ScreenId") & "CALLED") += ReturnedColln("KeyFields")
                Session(ReturnedColln("ScreenId") & "PrntTlBarAXN") = ReturnedColln("Mode")

                ' With more than one split part, screen types EV and N open through the script
                ' held in PageType, and EV also passes its type through evScrType. Every other
                ' case redirects.
                If ReturnedColln("SplitLength") > 1 Then
                    Select Case UCase(ReturnedColln("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", ReturnedColln("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", ReturnedColln("PageType"))
                        Case Else
                            ' Redirect with False does not end the response, so the hidden value
                            ' is still restored below.
                            Response.Redirect(ReturnedColln("PageType"), False)
                    End Select
                Else
                    Response.Redirect(ReturnedColln("PageType"), False)
                End If
                Me.HdnPageQryStrVal.Value = tmpHdnVal
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Fn Change Col value"
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Dim intCntr As Integer
        Dim Value
        Try

            ' Collection items cannot be replaced in place, so INNERTEXT is removed and added
            ' again, and every slot with that name is updated. With Append, the stored value ab
            ' plus c gives abc.
            For intCntr = 0 To UBound(Me.ColnEntVar)
                If Me.ColnEntVar(intCntr).Item("NAME") = ItemName Then
                    Value = Me.ColnEntVar(intCntr).Item("INNERTEXT")
                    Me.ColnEntVar(intCntr).Remove("INNERTEXT")
                    If Append Then
                        Me.ColnEntVar(intCntr).Add(Value + ItemValue, "INNERTEXT")


                    Else
                        Me.ColnEntVar(intCntr).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to return any entity value of a given name from the n Dimensional Entity Array"
    Function FnRtnColValue(ByVal ItemName As String) As String
        Dim intCntr As Integer
        Try

            ' Returns an empty string when the array is missing or no slot has that name;
            ' otherwise it returns the first matching value.
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) Then Exit Function
            For intCntr = 0 To UBound(Me.ColnEntVar)
                If Me.ColnEntVar(intCntr).Item("NAME") = ItemName Then
                    FnRtnColValue = Me.ColnEntVar(intCntr).Item("INNERTEXT")
                    Exit For
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to check whether a message type exists"
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim IntCount As Integer
        Dim ErrMsgNode As XmlNode
        Try
            Dim XDoc As XmlDocument = New XmlDocument
            ' Counts the child elements named MsgType directly under the ERRMSG root. Callers pass
            ' upper-cased XML and an upper-cased type, so the match ignores the original case. The
            ' result stays False when there are none.
            XDoc.LoadXml(StrXML)
            ErrMsgNode = XDoc.SelectSingleNode("ERRMSG")
            IntCount = ErrMsgNode.SelectNodes(MsgType).Count
            If IntCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnMsgBoxSettings"
    ''This function governs Msgbox settings which will be executed from codebehind
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            ' Reads the button type, default focus and default event from ERRMSG/MSGBOXSET into
            ' the ByRef arguments.
            Dim MsgBoxSet As XmlElement = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")

            StrBtnType = MsgBoxSet("BTNTYPE").InnerText
            StrDefFocus = MsgBoxSet("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxSet("DEFEVENT").InnerText

            MsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to show message box while postback operation"
    ''' <summary>
    ''' Function to display message on the Message Window in OM
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False) As Object
        Try
            Dim DefBtnType, DefFocus, DefEvent As String

            Dim XDoc As XmlDocument = New XmlDocument
            ' StrRtnErrMsg must be ERRMSG XML at this point. Settings from its MSGBOXSET take
            ' precedence over the defaults below.
            XDoc.LoadXml(StrRtnErrMsg)
            Dim ErrMsgNode As XmlNode = XDoc.SelectSingleNode("ERRMSG")

            If ErrMsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                Call FnMsgBoxSettings(XDoc, DefBtnType, DefFocus, DefEvent)

            Else
                Select Case Action
                    ' Without MSGBOXSET, actions E, PB and Z use ok for button, focus and event;
                    ' other actions leave all three empty.
                    Case "E", "PB", "Z"
                        DefBtnType = "ok"
                        DefFocus = "ok"
                        DefEvent = "ok"
                End Select
            End If

            ' The message XML itself is embedded in the FnDispMsg call.
            Dim StrJavaScript As String = "<SCRIPT language='javascript'>FnDispMsg('" & StrRtnErrMsg & "','','','" & DefBtnType & "', 'Alert',true,'" & DefFocus & "','" & DefEvent & "');"
            ' After a toolbar action with PROCESS messages, the browser runs FnAfterTBaction. With
            ' VALIDATIONS messages, the toolbar letter reverts to the previous action and the
            ' toolbar is rebuilt.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                Dim CurScrTB As String
                If ViewState("ScrType") <> Nothing Then
                    CurScrTB = ViewState("ScrType")
                Else
                    CurScrTB = "N"
                End If
                Me.HdnScrType.Value = Trim(CurScrTB)

                StrJavaScript += "FnAfterTBaction('" & Trim(CurScrTB) & "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                Me.ToolTxt.Value = ViewState("PreTBAction")
                Dim CurScrTB As String
                If ViewState("ScrType") <> Nothing Then
                    CurScrTB = ViewState("ScrType")
                Else
                    CurScrTB = "N"
                End If
                Me.HdnScrType.Value = Trim(CurScrTB)

                StrJavaScript += "objTB.Build('" & Trim(CurScrTB) & "');objTB.fnChangeTBBtn('" & Trim(CurScrTB) & "');"

            End If

            StrJavaScript += "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrJavaScript)
        Catch
            Throw
        End Try
    End Function

#End Region

    'FN TO SEPERATE THE HIDDEN VALUE PRIVODED IN THE PAGE LOAD
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim ArrVal(4) As String
        Try
            ' Splits on the pipe character and returns the 1-based part. For example,
            ' M1|S2|Path|RW gives S2 for 2, and an empty string for 5 because only four parts
            ' exist.
            ArrVal = Split(Value, "|")
            If ArrVal.Length >= ForMenuOrScreenOrPathOrRights Then
                Return ArrVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnInitScrSessions()
        Dim StrCurDtlHdnVal As String
        Dim StrReportId As String
        Try
            StrCurDtlHdnVal = Me.HdnPageQryStrVal.Value
            ' Each part comes from the query string when given, otherwise from the existing hidden
            ' value, so links without parameters keep the current context.
            If Request.QueryString("MID") <> "" Then
                Me.HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                Me.HdnPageQryStrVal.Value = FnRetPageHdnVal(StrCurDtlHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCurDtlHdnVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCurDtlHdnVal, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrCurDtlHdnVal, 4)
            End If

            ' The access rights are also copied to HdnStrTag when present.
            If FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) <> "" Then
                Me.HdnStrTag.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            End If
            ' ReportId is stored in Session("evRptCode") for procInitEntVar to pick up.
            If Request.QueryString("ReportId") <> "" Then
                StrReportId = Request.QueryString("ReportId")
                Session("evRptCode") = StrReportId
            End If

        Catch
            Throw
        End Try
    End Function

#Region "Function to convert true or false to y or n"
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' A checked control maps to Y and an unchecked one to N.
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Set Boolean Value of a given Y or N value"
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only Y checks the control; any other value, including an empty one, unchecks it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try

    End Function
#End Region

#Region "Performs Append and Remove Actions and Trims all unwanted characters"
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            ' DBNull becomes an empty string for String, or 0 for the numeric type names. CR and
            ' LF are then removed and the value trimmed, so " a" followed by vbCrLf and "b " gives
            ' ab.
            Dim strTypeUpper As String = UCase(Trim(StrType))
            If strTypeUpper = UCase("String") Then
                If IsDBNull(strValue) Then strValue = ""
            ElseIf strTypeUpper = UCase("Int16") Or strTypeUpper = UCase("Int32") Or strTypeUpper = UCase("Int64") Or strTypeUpper = UCase("Double") Then
                If IsDBNull(strValue) Then strValue = 0
            End If

            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region

    Private Function FnGetItAction()
        Try
            Dim prefix As String
            prefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both keys for this screen must exist, as FnGetIt writes them before opening the
            ' screen.
            If Session(prefix & "PrntTlBarAXN") IsNot Nothing Then
                If Session(prefix & "CALLED") IsNot Nothing Then
                    Call FnChangeColValues("evOprtnTag", Session(prefix & "PrntTlBarAXN"))

                    Call ProcRetKeyFldValFrmSes(Session(prefix & "CALLED"))
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' to take a dataset as the argument and then it returns the task group strings as a return value
    ''' </summary>
    ''' <param name="dsFlds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim drOMTasks As DataRow
        Dim StrCtlId As String
        Dim StrEnable As String
        Dim StrVisible As String
        Dim StrReadOnly As String
        Dim StrRowHide As String
        Dim StrClrCtl As String
        Dim StrFocus As String
        Dim IntCount As Integer
        Dim StrTaskGpStr As String

        Try
            StrTaskGpStr = Nothing
            ' Each row with a control id becomes one FnTaskGroupsProp call with lower-cased flags,
            ' and the calls are separated by CRLF. For example, CTLID TXTBrID with ENABLE N gives
            ' FnTaskGroupsProp('TXTBrID','n','','','','').
            For IntCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drOMTasks = dsFlds.Tables("TBLOMTASK").Rows(IntCount)
                StrCtlId = ""
                StrCtlId = Trim(FnChkDBNull(drOMTasks("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(drOMTasks("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(drOMTasks("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(drOMTasks("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(drOMTasks("ROWHIDE"), "String")))
                StrClrCtl = LCase(Trim(FnChkDBNull(drOMTasks("CLEARCTL"), "String")))
                StrFocus = Trim(FnChkDBNull(drOMTasks("FOCUSTOCTRL"), "String"))
                If StrCtlId <> "" Then
                    StrTaskGpStr += "FnTaskGroupsProp('" & StrCtlId & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClrCtl & "')" + vbCrLf
                    ' A FOCUSTOCTRL value is stored in ViewState and focus is registered on that
                    ' control.
                    If StrFocus <> "" Then
                        ViewState("FocusToCtrl") = StrFocus
                        Call Me.SetFocus(StrFocus)
                    End If
                End If
                drOMTasks = Nothing
            Next

            ' Returns Nothing when no row has a control id.
            Return StrTaskGpStr
        Catch
            Throw
        End Try
    End Function

    'This function sets the Taskgroups in viewstate of OMTaskGroup and Registers the Javascript function
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim StrTaskGroup As String
        Try
            StrTaskGroup = FnOMTaskGroupsProp(dsFlds) 'set taskgroups
            ' An empty result registers nothing. Otherwise the group is stored in ViewState for
            ' Page_Load to replay, and the DefaultOMTask key is used when OMTask is already taken
            ' in this request.
            If StrTaskGroup <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTaskGroup
                    ProcRegStartOMTask(StrTaskGroup) 'register scripts
                Else
                    ViewState("OMTaskGroup") = StrTaskGroup
                    ProcRegStartOMTask(StrTaskGroup, True) 'register scripts
                End If
            End If
        Catch
            Throw
        End Try
    End Function


#Region "ASSIGN CAPTION FROM THE RESOURCE FILE "
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim nosOfElements As XmlNodeList
        Dim xmlNode As XmlNode
        Dim StrNodeName As String
        Dim RowCnt As Integer
        Try
            RowCnt = 0
            ' A ResValue that is Nothing or empty keeps the default caption. Otherwise it is
            ' written into the matching PageCtlCaption of the caption XML and returned.
            If ResValue <> Nothing Then
                StrNodeName = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrNodeName)
                If Not IsNothing(xmlNode) Then
                    nosOfElements = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If nosOfElements.Count > 0 Then
                        nosOfElements.Item(0).InnerText = ResValue
                        RowCnt = 1
                    End If
                End If
            End If
            If RowCnt = 1 Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

    'This is for assiging the value that come form object mannager to the session 
    Private Function FnAssgnSessValFrmOM()
        Dim strArr() As String
        Dim strArr2() As String
        Dim intcntr As Integer
        Try
            ' evOMSessionValue has the form name|value,name|value. For example, evBrId|001 sets
            ' Session("evBrId") to 001. Empty entries and empty names are skipped.
            If FnRtnColValue("evOMSessionValue") <> "" Then

                Dim strSessionValues As String = FnRtnColValue("evOMSessionValue")
                strArr = FnSplit(strSessionValues, ",")
                For intcntr = 0 To strArr.Length - 1
                    If strArr(intcntr) <> "" Then
                        ReDim strArr2(2)
                        strArr2 = FnSplit(strArr(intcntr), "|")
                        If strArr2(0) <> "" Then Session(strArr2(0)) = strArr2(1)
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#Region "Split the Array"
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Dim StrReturnArray() As String
        Try
            StrReturnArray = Split(Value, Splitter)
            Return StrReturnArray

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Control Specific Tasks"
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Refills a month list by control id; other ids do nothing.
            Select Case CtlID
                Case "CBOFromMonth"
                    Call FnFillcombo(CBOFromMonth, "FASLdgr")
                Case "CBOToMonth"
                    Call FnFillcombo(CBOToMonth, "FASLdgr")
            End Select
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Combo Functions"
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Dim ds As DataSet
        Dim SelValue As String
        Dim SelText As String
        Dim count As Integer
        Try

            SelText = "<Select>"
            SelValue = ""
            ' evDateTime is updated before the entity array is turned into XML for the list
            ' request.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The current selection is remembered and chosen again after the refill. On first load
            ' nothing is selected, so the <Select> item with an empty value is picked.
            If Not IsNothing(ctrlName.SelectedItem) Then
                SelText = ctrlName.SelectedItem.Text
                SelValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If ds.Tables.Count > 0 Then
                Dim dt As DataTable
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    For count = 0 To dt.Rows.Count - 1
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column serves as both.
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dt.Rows(count).Item(0), dt.Rows(count).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dt.Rows(count).Item(0), dt.Rows(count).Item(0)))
                        End If
                    Next
                End If
                dt = Nothing
            End If

            ctrlName.Items.FindByValue(FnChkDBNull(SelValue, "String")).Selected = True

        Catch
            Throw
        End Try
    End Function

    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim IntLoopCnt As Integer
        Dim PrntTbAction As String
        Try
            ' CALLED is split into acronym, screen type, mode and key fields. Mode E replays an
            ' execute and any other mode replays a clear. A value without separators sets the
            ' toolbar letter to Z.
            Dim StrValue() As String = Split(KeyWords, StrSeperator)
            IntLoopCnt = StrValue.Length - 1
            For IntLoopCnt = 3 To IntLoopCnt
            Next

            If StrValue.Length > 1 Then
                PrntTbAction = StrValue(2)
                If PrntTbAction = "E" Then
                    Me.ToolTxt.Value = StrValue(2)
                Else
                    Me.ToolTxt.Value = "L"
                End If
                Call FnToolbarActions(Me.ToolTxt.Value, True)
            Else
                Me.ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "Dataset Functions"
    '''***************************************************************************
    '''Procedure     :  FnInitDataset
    '''Purpose           :  This function is used to Initialize the DataSet with TableColumns
    '''Input              :  Nothing
    '''Output           :  Nothing
    '''Revision       : 0.2
    ''' <remarks></remarks>


    Public Function FnInitDataset()
        Dim DrRow As DataRow
        Dim DtCols As DataColumnCollection
        Try
            ' Each table gets one row before its columns are defined, so the values start as
            ' DBNull; reads go through FnChkDBNull.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            ' TBLCONTROL holds the report filters, one column per input control.
            dsFlds.Tables.Add("TBLCONTROL")
            DrRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(DrRow)
            DtCols = dsFlds.Tables("TBLCONTROL").Columns
            With DtCols
                'prime key and cntrl fields
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("FromMonth", System.Type.GetType("System.String"))
                .Add("ToMonth", System.Type.GetType("System.String"))
                .Add("FromYear", System.Type.GetType("System.String"))
                .Add("ToYear", System.Type.GetType("System.String"))
                .Add("FromHeadCode", System.Type.GetType("System.String"))
                .Add("ToHeadCode", System.Type.GetType("System.String"))

            End With
            DtCols = Nothing
            ' TBLCONTROLDEF carries HDU_PK_ID and the report URL that ProcExecuteAction opens.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            DrRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrRow)
            DtCols = dsFlds.Tables("TBLCONTROLDEF").Columns
            With DtCols
                'prime key and cntrl fields
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
            End With
            DtCols = Nothing

            'Tasks-Captions-General Messages
            dsFlds.Tables.Add("TBLOMTASK")
            ' TBLOMTASK rows hold the enable, visible, read-only, row-hide, clear and focus
            ' instructions for each control, as returned by objOMan.
            DrRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(DrRow)
            DtCols = dsFlds.Tables("TBLOMTASK").Columns
            With DtCols
                'prime key and cntrl fields
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
            DtCols = Nothing

        Catch
            Throw
        End Try
    End Function

    Public Function FnAssignToDataset()
        Dim DrCntl As DataRow
        Dim DrUrl As DataRow
        Dim drOMTasks As DataRow


        Try
            ' Ensures row 0 exists, then copies the form into it. The month values come from the
            ' selected list items.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DrCntl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DrCntl)
            End If

            DrCntl = dsFlds.Tables("TBLCONTROL").Rows(0)
            DrCntl("OprBrID") = Me.HDNOprBrID.Value
            DrCntl("BrID") = Me.TXTBrID.Text
            DrCntl("FromMonth") = Me.CBOFromMonth.SelectedItem.Value
            DrCntl("ToMonth") = Me.CBOToMonth.SelectedItem.Value
            DrCntl("FromYear") = Me.TXTFromYear.Text
            DrCntl("ToYear") = Me.TXTToYear.Text
            DrCntl("FromHeadCode") = Me.TXTFromHeadCode.Text
            DrCntl("ToHeadCode") = Me.TXTToHeadCode.Text
            DrCntl = Nothing


            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DrUrl = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrUrl)
            End If
            DrUrl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

            DrUrl("HDU_PK_ID") = Me.HDN_HDU_PK_ID.Value
            DrUrl("URL") = Me.HDN_URL.Value
            DrUrl = Nothing

            ' Task instructions are blanked before sending, so only the reply sets them.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then drOMTasks = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTasks)
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetriveFromDs()
        Dim DrCntl As DataRow
        Dim DrRow As DataRow
        Dim DrUrl As DataRow
        Dim drOMTasks As DataRow

        Try
            ' The status bar labels show the record status and modification details from the
            ' entity array.
            Me.sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            Me.sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            Me.sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            Me.sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then DrCntl = dsFlds.Tables("TBLCONTROL").NewRow : dsFlds.Tables("TBLCONTROL").Rows.Add(DrCntl)
            DrCntl = dsFlds.Tables("TBLCONTROL").Rows(0)
            Me.HDNOprBrID.Value = CType(FnChkDBNull(DrCntl("OprBrID"), "String"), String)
            Me.TXTBrID.Text = CType(FnChkDBNull(DrCntl("BrID"), "String"), String)
            Me.CBOFromMonth.ClearSelection()
            ' Selections are cleared first so that only the stored value is selected. An empty
            ' stored value selects the <Select> item.
            Me.CBOFromMonth.Items.FindByValue(CType(FnChkDBNull(DrCntl("FromMonth"), "String"), String)).Selected = True
            Me.CBOToMonth.ClearSelection()
            Me.CBOToMonth.Items.FindByValue(CType(FnChkDBNull(DrCntl("ToMonth"), "String"), String)).Selected = True
            Me.TXTFromYear.Text = CType(FnChkDBNull(DrCntl("FromYear"), "String"), String)
            Me.TXTToYear.Text = CType(FnChkDBNull(DrCntl("ToYear"), "String"), String)
            Me.TXTFromHeadCode.Text = CType(FnChkDBNull(DrCntl("FromHeadCode"), "String"), String)
            Me.TXTToHeadCode.Text = CType(FnChkDBNull(DrCntl("ToHeadCode"), "String"), String)
            DrCntl = Nothing


            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then DrRow = dsFlds.Tables("TBLCONTROLDEF").NewRow : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrRow)
            DrUrl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            Me.HDN_HDU_PK_ID.Value = CType(FnChkDBNull(DrUrl("HDU_PK_ID"), "String"), String)
            Me.HDN_URL.Value = CType(FnChkDBNull(DrUrl("URL"), "String"), String)
            DrUrl = Nothing


            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then drOMTasks = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTasks)
            ' Applies the task instructions from the returned dataset to the browser.
            Call FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    '''***************************************************************************
    '''Procedure     :  FnClearCtls
    '''Purpose           :  This function is used to clear the Controls data
    '''Input              :  Nothing
    '''Output           :  Clear the Controls data
    '''Revision       : 0.2
    ''' <remarks></remarks>


    Public Function FnClearCtls()

        Try

            Me.HDNOprBrID.Value = ""
            Me.TXTBrID.Text = ""
            ' Cleared lists show their first item, <Select>.
            Me.CBOFromMonth.ClearSelection()
            Me.CBOToMonth.ClearSelection()
            Me.TXTFromYear.Text = ""
            Me.TXTToYear.Text = ""
            Me.TXTFromHeadCode.Text = ""
            Me.TXTToHeadCode.Text = ""
            Me.HDN_HDU_PK_ID.Value = ""
            Me.HDN_URL.Value = ""
        Catch
            Throw
        End Try

    End Function

    '''***************************************************************************
    '''Procedure     :  FnFocusToFirstCtl
    '''Purpose           :  This function is used to set the focus to the first control
    '''Input              :  Nothing
    '''Output           :  Focus on the first control
    '''Revision       : 0.2
    ''' <remarks></remarks>


    Public Function FnFocusToFirstCtl()
        Try
            ' Focus goes to the branch id box only while it is enabled.
            If Me.TXTBrID.Enabled Then
                Call SetFocus("TXTBrID")
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            ' Copies one dataset cell from row 0 into Hdnxml, only when SetXml is True.
            If SetXml = True Then
                Me.Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0)(CtlName), String)
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnClearDataset()

        Dim DrCntl As DataRow
        Dim DrUrl As DataRow
        Dim drOMTasks As DataRow


        Try
            ' Same row guarantee as FnAssignToDataset, but it writes empty strings instead of form
            ' values.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DrCntl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DrCntl)
            End If

            DrCntl = dsFlds.Tables("TBLCONTROL").Rows(0)
            DrCntl("OprBrID") = ""
            DrCntl("BrID") = ""
            DrCntl("FromMonth") = ""
            DrCntl("ToMonth") = ""
            DrCntl("FromYear") = ""
            DrCntl("ToYear") = ""
            DrCntl("FromHeadCode") = ""
            DrCntl("ToHeadCode") = ""
            DrCntl = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DrUrl = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrUrl)
            End If
            DrUrl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            DrUrl("HDU_PK_ID") = ""
            DrUrl("URL") = ""
            DrUrl = Nothing

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then drOMTasks = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTasks)
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
#End Region

    Public Function FnExecuteValues()
        Dim ArResult() As String
        Try
            ' Form values go into dsFlds and evDateTime is refreshed before the XML is built. The
            ' reply is read back through FuncGetXMLString, and ArResult(0) is the status that
            ' callers treat as success when it is -1.
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            ' blnAllowOverride is passed only here; the event and page-init calls always send
            ' False.
            ArResult = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = ArResult(0)

            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Dim ArResult() As String

        Try
            ' Same exchange as FnExecuteValues, but reported as an event of CtlName and never with
            ' overrides.
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            ArResult = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, False)
            objXmlMsg.FuncGetXMLString(ArResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = ArResult(0)
            Call FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    'Parameter for function - None
    'Purpose Of Function - To get the Operation Anchor Tasks on page and control level
    '     Get the Procedures for  pageload &  controls i.e reset,enable ,setactions  &  static functions .

    Public Function FnPageInitFuncs() As String
        Dim ArResult() As String
        Try
            ' Unlike the other calls, the form is not copied into the dataset first; the dataset
            ' is sent as it was initialized.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            ArResult = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False)
            objXmlMsg.FuncGetXMLString(ArResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = ArResult(0)

            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim arrTasks() As String
        Dim NoofTasks As Integer
        Dim Counter As Integer
        Dim strDynTaskGrp As String

        Try
            ' Splits the task names on the pipe character. With a function name, A|B gives
            ' FnExecuteTasks('A');FnExecuteTasks('B');. With an empty name, each task goes to
            ' FnExeCuteServerTasks and an empty string is returned.
            arrTasks = Split(Value, "|")
            NoofTasks = arrTasks.Length - 1
            For Counter = 0 To NoofTasks
                If FnName <> "" Then
                    strDynTaskGrp += FnName & "('" & arrTasks(Counter) & "');"
                Else
                    Call FnExeCuteServerTasks(arrTasks(Counter))
                End If

            Next
            Return strDynTaskGrp
        Catch
            Throw
        End Try
    End Function

    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim strExecuteTaskScript As String
        Try
            ' evTaskName names the tasks to run; an empty value means nothing is registered.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                strExecuteTaskScript = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                ' Normal calls use the key ExecuteTask, and PreRender passes IsFromPB to use
                ' DefaultExecuteTask. This lets PreRender check whether ExecuteTask was already
                ' registered in this request.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", strExecuteTaskScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strExecuteTaskScript)
                End If
                Call FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' The entity array is saved again after the tasks are run.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnXMLforCaption() As String
        Try
            ' Default captions. Each PageCtlName is the name that FnAsgnCaptn looks up with its
            ' XPath.
            Return "<DETAIL>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromHeadCode</PageCtlName>    <PageCtlCaption>From Head Code</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromMonth</PageCtlName>    <PageCtlCaption>From Month</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromYear</PageCtlName>    <PageCtlCaption>From Year</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>opbrid</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>FAS Ledger Report</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToHeadCode</PageCtlName>    <PageCtlCaption>To Head Code</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToMonth</PageCtlName>    <PageCtlCaption>To Month</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToYear</PageCtlName>    <PageCtlCaption>To Year</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
        Catch
            Throw
        End Try
    End Function
End Class
