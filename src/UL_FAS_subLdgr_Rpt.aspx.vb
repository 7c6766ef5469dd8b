Imports System.Xml
Imports System.Threading
Imports System.Web.UI

Partial Public Class UL_FAS_subLdgr_Rpt
    Inherits System.Web.UI.Page

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    '**                             
    '** Procedure Objects  Declarations / Page Level Variables / Constants'
    Dim objOMan As New OM_Reports.OM_Report
    ''' <summary>
    ''' objTdll supplies two services on this page: FNReadResource, which reads localized caption
    ''' text in ProcAsgnValToCaptn, and FnXMLToDS, which turns the list-item XML returned for the
    ''' month combos into a DataSet in FnFillcombo.
    ''' </summary>
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' objUIFunctions supplies the GetIt delimiter below and the keyword lookup FnGetItCommon that
    ''' FnGetIt uses to find the screen to jump to.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions 'Class for UI ENTITY MAPPING
    ''' <summary>
    ''' Read once per request during field initialisation. FnGetIt joins the per-screen "CALLED"
    ''' session string with this delimiter and ProcRetKeyFldValFrmSes splits it again, so both sides
    ''' depend on getting the same value from FnGetDelimiter("GetIt").
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' Language code for error messages and caption resources. ProcRefreshSessions fills it from
    ''' evUsrBrwLang, or from evBrDefLangId when that is missing. It is still Nothing in Page_Init
    ''' and in any Page_Load failure before ProcRefreshSessions runs.
    ''' </summary>
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Empty error envelope sent with every outgoing request: the menu check and each
    ''' FuncSetXMLString call that builds XML for the OM layer.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Passed to FnSetToDB on Execute. A new page instance is built for every request, so this is
    ''' True only during the btnHdnErrMsg request in which the user answered "Y" to a message; every
    ''' other request sends False.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' Message XML returned by the menu check or by an OM call. FnShowMsgPage loads it with LoadXml
    ''' and reads its ERRMSG root, so it must hold well-formed XML with that root by the time a
    ''' message is shown.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' StrXmlCaption and StrDetXmlSchema are built on first load and carried across postbacks in
    ''' ViewState, because objOMan is created fresh for every request and must be given both again.
    ''' </summary>
    Dim StrReportId, StrXmlCaption, StrDetXmlSchema As String
    ''' <summary>
    ''' Working DataSet for the screen's fields (tables TBLCONTROL, TBLCONTROLDEF and TBLOMTASK). It
    ''' is built by FnInitDataset on first load. After that it lives in Session under the screen id
    ''' plus "Dsflds", and GetDsfldsFrmSession restores it on each postback.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Audit writer. Page loads, Clear, Print and Execute each insert a "Screen" audit row keyed by
    ''' the session id, the user and the menu id.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    ''' <summary>
    ''' FuncisMnuValid on this object decides on every request whether the user may open this menu
    ''' entry.
    ''' </summary>
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    ''' <summary>
    ''' Converts between the entity collection plus dsFlds and the XML exchanged with objOMan
    ''' (FuncSetXMLString going out, FuncGetXMLString coming back).
    ''' </summary>
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    ''' <summary>
    ''' Used by ProcBtnUp and ProcBtnClose to look up the parent menu entry and the top menu entry
    ''' they navigate to.
    ''' </summary>
    Dim ObjOmMgr As New OM_MainPage

    ''' <summary>
    ''' Entity variables sent with every OM request: 25 Collections, each holding a value under key
    ''' "INNERTEXT" and a variable name under key "NAME". The array is persisted per screen in
    ''' Session under the screen id plus "EntColl".
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_FAS_subLdgr_View.aspx"
    Dim StrAddPageName As String = "UL_FAS_subLdgr_Add.aspx"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '** ********************************************************************************
    '** Subroutine Name                  : Page_Init                             
    '** Created Date                     : 19 Mar 2005                           
    '** Modified By                      :                                       
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Every event handler on this page follows the same pattern: publish the exception, store
        ' a localized message in Session("TTErrMsg"), then redirect to the shared error page.
        Try
            'CODEGEN : This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        Catch Ex As Exception
            '' Error handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            ' The Catch block fills the VB Err object, so Err.Number and Err.Description describe
            ' Ex. strlang has not been set yet at Init, so the message lookup receives Nothing for
            ' the language.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            ' Response.Redirect without a second argument ends the response, so no later page
            ' stage runs after an error.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  :  Page_Load                             
    '** Created Date                     : 19 Mar 2005                           
    '** Modified By                      :                                       
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '#Region " Variable Declaration "
        Dim Result As String()
        Dim strScript As String

        '#Region " Login Checking "
        Try
            ' Session.Timeout is in minutes and window.setTimeout expects milliseconds. A
            ' 20-minute timeout gives 20*60*1000 = 1,200,000 ms, after which the client-side
            ' FnSessionEnded runs. The script is registered before the login check, so it goes out
            ' with every response.
            Dim StrJavaScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrJavaScript)
            ' Session returns Object, and VB treats a missing (Nothing) value as equal to "". An
            ' expired session and an empty user id both send the browser to the login page.
            If Session("evUsrId") = "" Then
                ' Navigation happens in the browser through FnLinkUp. Exit Sub then skips
                ' everything else in Page_Load, including storing the entity collection and the
                ' dataset.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If
            '#End Region
            '#Region " InitScrSessions "
            If Not IsPostBack Then
                ' The four-part "menu|screen|path|rights" hidden value is built from the query
                ' string only on the first request. On postbacks HdnPageQryStrVal comes back from
                ' the form, so the page keeps its identity after the URL has been used.
                FnInitScrSessions()
            End If
            ' The session id serves as UNQID for the menu check and for every audit row this page
            ' writes.
            Session("UNQID") = Session.SessionID
            ' The menu id (first segment of the hidden value) is checked together with the user,
            ' the branch and the job role at the current date and time. The code treats Result(0)
            ' = "-1" as allowed and shows Result(1) as the message otherwise.
            Result = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' When the menu is refused, the IsFromPostBack flag makes btnHdnErrMsg navigate up a
            ' level once the user closes the message. Action "PB" gives the message box default
            ' "ok" settings, and Exit Sub stops all further loading.
            If Result(0) <> "-1" Then ViewState("IsFromPostBack") = "True" : StrRtnErrMsg = Result(1) : FnShowMsgPage("PB") : Exit Sub

            ' One-shot handoff: a screen type left in Session (FnGetIt sets "EV" this way) is
            ' moved into ViewState and cleared from Session, so only the first page to load after
            ' the handoff sees it. HdnScrType exposes the value to the toolbar script.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then ViewState("ScrType") = Trim(Session("evScrType")) : Session("evScrType") = "" : HdnScrType.Value = Trim(ViewState("ScrType"))
            ' Runs before the first-load block so ColnEntVar is never Nothing on any path. On
            ' first load a collection left over from an earlier visit to the same screen id may be
            ' picked up here, but procInitEntVar below replaces it.
            GetEntColFrmStorage()
            '#End Region
            '#Region " Refresh Sessions Values "
            ProcRefreshSessions()
            '#End Region
            '#Region " Reg Clien Administration "  
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(CType(ViewState("OMTaskGroup"), String))
            ' First-request setup: build the dataset and entity variables, fill headers and
            ' captions, fill the combos, replay any pending parent or GetIt action, then ask the
            ' OM layer to initialise the page.
            If Not IsPostBack Then
                '#Region " Load Dataset()"
                FnInitDataset()
                '#Region " Intialize EntColl Variables "
                procInitEntVar()

                '#End Region
                '#Region " Entity Variable Values "
                ProcAsgnEntValues()
                '#End Region
                '#Region " Assign Captions From Session "
                StrXmlCaption = FnXMLforCaption()
                ' The default caption XML is overlaid with localized resource text by
                ' ProcAsgnValToCaptn. The result is handed to objOMan and kept in ViewState so
                ' postbacks reuse it instead of rebuilding it.
                Dim objCaptnXmlDoc As New XmlDocument
                objCaptnXmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objCaptnXmlDoc)
                StrXmlCaption = objCaptnXmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                '** For retreiving or setting values from User Interface to XML form
                StrDetXmlSchema = dsFlds.GetXmlSchema
                ' The schema comes from the freshly built dsFlds. FuncGetXMLString receives it
                ' with every reply, so the table and column layout in FnInitDataset must match
                ' what the OM layer returns.
                objOMan.ScrXmlSchema = StrDetXmlSchema

                ' Restored in the postback branch below, since dsFlds is not rebuilt on postbacks.
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                '#End Region
            
                '#Region "Audit Trails"
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                '#End Region
                FnFillcombo(CBOFromMonth, "FASLdgr")
                ' Both month lists use the same "FASLdgr" list purpose. They must be filled before
                ' FnRetriveFromDs, which selects stored values by looking them up in these items.
                FnFillcombo(CBOToMonth, "FASLdgr")
                ' BtnTriggered is a one-shot flag left in Session by the page that navigated here
                ' ("btnGetIt" from FnGetIt, "BtnParent" from BtnParent_ServerClick). It is removed
                ' before acting so a refresh does not replay it.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        ' Replays the GetIt request: the stored mode and key fields either run
                        ' Execute or clear the screen.
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        ' PrntIDs is dropped together with the trigger so that nothing from the
                        ' parent selection outlives this load.
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action, stored per screen id, becomes the current
                        ' operation tag before the stored state is restored.
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN"))
                        '** Retrieve Entity Column Collection Values From Storage
                        GetEntColFrmStorage()
                        '** Retrieve Dsflds Values From Storage object
                        GetDsfldsFrmSession()
                        ' Copies this screen's stored dataset to a general "Dsflds" key so it can
                        ' be restored again after FnToolbarActions. FnToolbarActions ends by
                        ' calling AsgnDsfldsintoSession, which rewrites the per-screen key.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        ' Re-sends any task names held in evTaskName to the client before the
                        ' controls are rebound.
                        FnExecuteTask()
                        FnRetriveFromDs()
                        ' ToolTxt carries the replayed action code into FnToolbarActions. Only
                        ' "L", "P" and "E" do any work there. The True argument suppresses the
                        ' audit row, because this is a replay and not a user click.
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        ' dsFlds is then reassigned from the copy taken above, and the temporary
                        ' key is removed so it cannot leak into a later page.
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        ' Rebinds the controls from the dataset just reassigned, so the screen
                        ' shows the restored values.
                        FnRetriveFromDs()

                    End If

                End If

                '#Region " FnPageInitFuncs() "
                Dim ChkScriptString As Object = FnPageInitFuncs()
                ' "-1" means the OM init succeeded. Any other value shows StrRtnErrMsg using the
                ' first character of evOprtnTag (normally "Z" from procInitEntVar, which gets
                ' default "ok" buttons). Exit Sub skips the session storage at the end of
                ' Page_Load on this path.
                If ChkScriptString <> "-1" Then
                    ' Makes btnHdnErrMsg navigate up a level after the user acknowledges the init
                    ' message.
                    ViewState("IsFromPostBack") = "True"
                    FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1))
                    Exit Sub
                Else
                    ' On success, the controls are filled from the dataset as the OM init left it.
                    FnRetriveFromDs()
                End If
                '#End Region
                ViewState("DefaultOMTask") = ViewState("OMTaskGroup")

                ' Puts focus on the branch id box when it is enabled.
                FnFocusToFirstCtl()
            Else

                ' On postbacks the caption XML and schema come back from ViewState and are given
                ' to the new objOMan instance. Without them the OM calls of this request would
                ' lack the screen's caption and schema.
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                '** Retrieve Entity Column Collection Values From Storage
                GetEntColFrmStorage()

                '** Retrieve Dsflds Values From Storage object
                GetDsfldsFrmSession()

            End If
            '** Assign Values to Entity Collection After PostBack
            AsgnEntColintoStorage()
            '** Assign Values to DataSet After PostBack          
            AsgnDsfldsintoSession()
            '#End Region
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            ' Same error path as Page_Init. By this point strlang is usually set, so the message
            ' is localized.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            ' Redirecting ends the request, so the storage calls at the end of the Try block are
            ' skipped after a failure.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : Page_PreRender
    '** Created Date                     : 19 Mar 2005                           
    '** Modified By                      :                                       
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '**
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        '#Region " Variable Declaration "
        Dim ChkScriptString1 As String
        Dim strTempVar As String
        '#End Region
        Try
            '#Region " Session Del for ParentChild "

            strTempVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            ' On the first load, Page_Load has already used the per-screen handoff keys:
            ' FnGetItAction reads PrntTlBarAXN and CALLED, and the parent branch reads
            ' PrntTlBarAXN. Removing them here keeps a later visit to the same screen from
            ' replaying them.
            If Not IsPostBack Then
                If Not Session(strTempVar + "PrntTlBarAXN") Is Nothing Then Session.Remove(strTempVar + "PrntTlBarAXN")
                If Not Session(strTempVar + "CALLED") Is Nothing Then Session.Remove(strTempVar + "CALLED")
            End If
            '#End Region

            '#Region " Execute TaskGroups() For Links "
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                ' If no handler has registered the "ExecuteTask" script in this request, the task
                ' names held in evTaskName are sent again under the "DefaultExecuteTask" key. This
                ' also reruns FnSplitTaskGrp and stores the entity collection.
                FnExecuteTask(True)
            End If
            '#End Region
            '#Region " Call Onprocess End "
            ChkScriptString1 = "<script language=JavaScript>"
            ' Builds a script block that calls the client-side fnOnProcessEnd. It is registered on
            ' every render, including error-message renders.
            ChkScriptString1 += "fnOnProcessEnd();<"
            ChkScriptString1 += "/script>"
            RegisterStartupScript("OnProcessEnd", ChkScriptString1)
            '#End Region
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : btnToolHidden_ServerClick                              
    '** Created Date                     :                             
    '** Modified By                      :               
    '** Modificaion Date                 :                                
    '** Description                      :                                        
    '** Called From                      :                                       
    '**
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try

            ' The client puts a one-letter toolbar code into ToolTxt and then clicks this hidden
            ' button. The code is trimmed because FnToolbarActions matches it exactly. The default
            ' False argument means an audit row is written.
            FnToolbarActions(ToolTxt.Value.Trim())
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : btnHidden_ServerClick                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        '#Region " Local Variables "
        Dim objReturnedValue As Object
        Dim strOnloadCode As String
        '#End Region
        '#Region " btnHidden_ServerClick "
        Try
            ' Adds a client attribute that names fnOnProcessStart. It only affects the markup
            ' rendered by this response.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")

            '#Region " FnUIEventRtnFuncs() "

            objReturnedValue = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' The current control values go to the OM layer as event "ServerClick" on control
            ' "btnHidden". "-1" is success. Any other value stores "True#btnHidden", which
            ' btnHdnErrMsg later splits on "#" to put focus back on btnHidden.
            If objReturnedValue <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"

                FnShowMsgPage(ToolTxt.Value.Trim())
                ' Even after a failed event, the control properties the OM placed in TBLOMTASK are
                ' applied. Exit Sub then skips the session-value and special-script handling.
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                ' On success, the controls are refilled from dsFlds as the event reply updated it.
                ' This also re-registers any OM task properties.
                FnRetriveFromDs()
            End If
            ' Copies any "name|value" pairs the OM returned in evOMSessionValue into Session.
            FnAssgnSessValFrmOM()
            ' evOMSplValue is passed to RegisterStartupScript unchanged, without the script tags
            ' other helpers add. The OM layer therefore has to return complete script markup.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strOnloadCode = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strOnloadCode)
            End If
            '#End Region
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : BtnParent_ServerClick                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        '#Region " BtnParent_ServerClick "
        Try
            ' Registers a client-side navigation to the parent menu entry. The BtnParent flag then
            ' tells the next Page_Load that handles it, as this page does, to replay the parent's
            ' stored toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : BtnClose_ServerClick                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        '#Region " BtnClose_ServerClick "
        Try
            ' Registers a client-side navigation to the top-level menu entry for this menu id.
            ProcBtnClose()
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : btnGetIt_ServerClick                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Resolves the keywords typed into txtGetIt to a target screen and either opens it in
            ' a new window or redirects to it.
            FnGetIt()
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : btnHdnErrMsg_ServerClick                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        '#Region " btnHdnErrMsg_Click "
        Dim arTaskParts() As String
        Try
            Dim result As String
            ' HdnErrMsgvalue holds the user's answer from the client message box. "Y" means the
            ' user chose to override a warning from the last toolbar action.
            result = HdnErrMsgvalue.Value
            If result = "Y" Then
                ' The override flag is sent to FnSetToDB only in this request. The operation tag
                ' goes back to the action before the message, and the same toolbar action reruns
                ' without a new audit row.
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                ' Cleared so that a later acknowledgement is not read as another "Y".
                HdnErrMsgvalue.Value = ""
            Else

                ' Set when the menu check or the page init failed. Acknowledging that message
                ' leaves the screen by navigating up a level, and the flag is reset so it fires
                ' only once.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    ' IsFromEvent has the form "True#controlId". "True#btnHidden" splits into two
                    ' parts, so the flag becomes "True" and focus goes to btnHidden. A value
                    ' without "#", such as "False", stays as it is.
                    arTaskParts = ViewState("IsFromEvent").Split("#")
                    Select Case arTaskParts.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arTaskParts(0)
                        Case 2
                            ViewState("IsFromEvent") = arTaskParts(0)
                            SetFocus(arTaskParts(1))
                    End Select
                End If
                ' When the message did not come from a UI event, the controls are rebound from the
                ' dataset and the operation tag, ToolTxt and the toolbar are returned to the
                ' action that was current before the message.
                If ViewState("IsFromEvent") <> "True" Then
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnChangeToPreTBAction()
                Else
                    ' Event-sourced messages need no rollback. The flag is just reset, so the next
                    ' acknowledgement takes the rollback path unless another event sets it again.
                    ViewState("IsFromEvent") = "False"
                End If 'Not IsFromEvent


            End If
        Catch Ex As Exception
            ' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : FnToolbarActions                              
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        '#Region " FnToolbarActions() "
        Try
            ' Keeps the last character of the current operation tag before it is changed. For
            ' example, evOprtnTag "Z" saves "Z". "E" restores this value below, and the message
            ' handlers use it to roll the toolbar back.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            '#Region " Select Case Toolaction() "
            Select Case Action
                ' "L" (Clear): records an audit row unless this is a replay, marks the tag, then
                ' blanks the dataset and the controls.
                Case "L"
                    'Audit trail
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcClearAction()
                ' "P" changes only the operation tag here. No server work is done for this code in
                ' this method.
                Case "P"
                    'Audit trail
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action)
                ' "E" (Execute): the tag is "E" while ProcExecuteAction sends the data to the OM
                ' layer, so the request carries that operation. Afterwards the saved previous tag
                ' is restored.
                Case "E"
                    'Audit trail
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcExecuteAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
            End Select
            ' Runs for every action code, including codes that match no case, so Session always
            ' holds the latest entity values and dataset after a toolbar action.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            '#End Region
        Catch Exp As Exception
            ' A bare Throw keeps the original stack trace. The calling event handler publishes the
            ' exception and redirects to the error page.
            Throw
        End Try
        '#End Region
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : Page_Unload 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : A good instance would be closing COM objects' 
    '** Called From                      :                                       
    '** 
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' Drops the page's references at the end of the request. The copies already stored in
        ' Session and ViewState are not affected.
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

        Catch Ex As Exception
            '' Error Handler
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            ' Unlike the other handlers, this call also passes the exception object to the message
            ' lookup.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : procInitEntVar 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : Initialises the entity variable collection
    '** Called From                      :                                       
    '** 
    Private Sub procInitEntVar()
        Try
            ' ReDim to 24 gives slots 0 to 24, 25 in all. FnChangeColValues and FnRtnColValue scan
            ' every slot by its "NAME" key, so each slot needs a Collection. A new variable needs
            ' a higher bound and a filled slot.
            ReDim ColnEntVar(24)

            ColnEntVar(0) = New Collection
            ' The value goes in under key "INNERTEXT" and the variable name under "NAME". Every
            ' lookup in this page uses exactly these two keys.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", , )
            ColnEntVar(0).Add("evUsrId", "NAME", , )

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", , )
            ColnEntVar(1).Add("evJobRole", "NAME", , )

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", , )
            ColnEntVar(2).Add("evLogDt", "NAME", , )

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", , )
            ColnEntVar(3).Add("evLogTime", "NAME", , )

            ColnEntVar(4) = New Collection
            ' evMnuId and evScrId are the first and second segments of the hidden page value. On
            ' first load FnInitScrSessions has already built it from the query string.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )

            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z". FnShowMsgPage gives "Z" the same default "ok"
            ' buttons as "E" and "PB".
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )

            ColnEntVar(7) = New Collection
            ' Starts empty. The OM replies fill it in, and FnRetriveFromDs shows it in the status
            ' bar.
            ColnEntVar(7).Add("", "INNERTEXT", , )
            ColnEntVar(7).Add("evRecStatus", "NAME", , )

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", , )
            ' Starts empty. When an OM reply fills it, FnExecuteTask splits it on "|" and sends
            ' each task name to the client.
            ColnEntVar(8).Add("evTaskName", "NAME", , )

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", , )
            ColnEntVar(9).Add("evBrId", "NAME", , )

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", , )
            ColnEntVar(10).Add("evBrName", "NAME", , )

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", , )
            ColnEntVar(11).Add("evBusnsDt", "NAME", , )

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", , )
            ColnEntVar(12).Add("evBrCyId", "NAME", , )

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", , )
            ColnEntVar(13).Add("evBrDefLangId", "NAME", , )

            ColnEntVar(14) = New Collection
            ' evAccessRights comes from the fourth segment of the hidden page value, the same
            ' value FnInitScrSessions copies into HdnStrTag.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )

            ColnEntVar(15) = New Collection
            ' FnFillcombo and each OM call rewrite this with the current date and time before
            ' sending the request.
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )

            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            ColnEntVar(17).Add("evGenUniqueID", "NAME", , )

            ColnEntVar(18) = New Collection
            ' FnInitScrSessions runs before this method on first load, so a ReportId in the query
            ' string is already in Session("evRptCode") and is captured here.
            ColnEntVar(18).Add(Session("evRptCode"), "INNERTEXT", , )
            ColnEntVar(18).Add("evRptCode", "NAME", , )

            ColnEntVar(19) = New Collection
            ' evOMSplValue and evOMSessionValue start empty. After btnHidden, a script value is
            ' registered as-is and "name|value" pairs are copied into Session.
            ColnEntVar(19).Add("", "INNERTEXT", , )
            ColnEntVar(19).Add("evOMSplValue", "NAME", , )

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add("", "INNERTEXT", , )
            ColnEntVar(20).Add("evOMSessionValue", "NAME", , )

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add(Session("evCmpName"), "INNERTEXT", , )
            ColnEntVar(21).Add("evCmpName", "NAME", , )

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", , )
            ' The modification status, user and date start empty and are shown in the status bar
            ' by FnRetriveFromDs.
            ColnEntVar(22).Add("evRecModifiedStatus", "NAME", , )

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", , )
            ColnEntVar(23).Add("evModifiedBy", "NAME", , )

            ColnEntVar(24) = New Collection
            ColnEntVar(24).Add("", "INNERTEXT", , )
            ColnEntVar(24).Add("evModifiedDate", "NAME", , )

        Catch Exp As Exception
            ' Rethrown to the page-level handler.
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcBtnUp 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : 
    '** Called From                      :  
    '** 
    Private Sub ProcBtnUp()
        Dim DSt As New DataSet
        Dim ScrUrl, strScript As String
        Dim Mtype As String
        Dim ParentPageName As String
        Dim tmpStr As String
        Try
            ' The first argument joins the screen id, the user id and the current time of day, for
            ' example "S20" + "U1" + "10:15:30.1234567". The lookup also receives the menu id, the
            ' user and the job role.
            DSt = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + DateTime.Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If DSt.Tables.Count > 0 Then
                Dim DRow As DataRow
                ' Only the first row of the first table is used.
                DRow = DSt.Tables(0).Rows(0)
                ' The hidden value is switched to the parent's "MId|ScrId|MenuPath|AccessRights"
                ' so FnRetPageHdnVal can read the parent's parts, and it is restored afterwards so
                ' this page's identity does not change.
                tmpStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(DRow("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("AccessRights"), "String")
                ScrUrl = FnChkDBNull(DRow("link"), "String")
                Mtype = FnChkDBNull(DRow("MnuType"), "String")
                ' Entries of type "M" navigate to their link as it is. Other entries get the
                ' parent's parts as a query string: MId "M10", ScrId "S20", path "Reports" and
                ' rights "R" give link?ACR=R&MID=M10&SCR=S20&MPT=Reports.
                If Mtype = "M" Then
                    ParentPageName = ScrUrl
                Else
                    ParentPageName = ScrUrl & "?ACR=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)) & "&MID=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)) & "&SCR=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)) & "&MPT=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = tmpStr
                DRow = Nothing
                ' The browser does the navigation through FnLinkUp after this response is
                ' rendered, so the server-side request still completes normally.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & ParentPageName & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcBtnClose 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : 
    '** Called From                      :  
    '** 
    Private Sub ProcBtnClose()
        Dim DSt As New DataSet
        Dim ScrUrl, strScript As String
        Dim Mtype As String
        Dim ParentPageName As String
        Dim tmpStr As String
        Try
            ' Same steps as ProcBtnUp, but FnGetTopMenuDetl supplies the target, and the script is
            ' registered under its own key "CloseMenu".
            DSt = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + DateTime.Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If DSt.Tables.Count > 0 Then
                Dim DRow As DataRow
                DRow = DSt.Tables(0).Rows(0)
                tmpStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(DRow("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DRow("AccessRights"), "String")
                ScrUrl = FnChkDBNull(DRow("link"), "String")
                Mtype = FnChkDBNull(DRow("MnuType"), "String")
                If Mtype = "M" Then
                    ParentPageName = ScrUrl
                Else
                    ParentPageName = ScrUrl & "?ACR=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)) & "&MID=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)) & "&SCR=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)) & "&MPT=" & (FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = tmpStr
                DRow = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & ParentPageName & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : AsgnEntColintoStorage 
    '** Created Date                     : 20 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub AsgnEntColintoStorage()
        Dim StrScrID As String
        Try
            ' The storage key is the screen id plus "EntColl". Different screens in one session
            ' keep separate collections, while two windows of the same screen in one session share
            ' one key.
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Session.Add and the indexer set the same key here. The first store uses Add, later
            ' stores overwrite.
            If Session(StrScrID + "EntColl") Is Nothing Then
                Session.Add(StrScrID + "EntColl", ColnEntVar)
            Else
                Session(StrScrID + "EntColl") = ColnEntVar
            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : GetEntColFrmStorage 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                      
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub GetEntColFrmStorage()
        Dim StrScrID As String

        Try
            ' Restores the collection saved by AsgnEntColintoStorage for this screen id. When
            ' nothing is stored yet, a fresh collection is built from the current Session values.
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrScrID + "EntColl") Is Nothing Then
                ColnEntVar = DirectCast(Session(StrScrID & "EntColl"), Collection())
            Else
                '** Initialise the Entity variable collection
                procInitEntVar()
            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : AsgnDsfldsintoSession 
    '** Created Date                     : 20 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub AsgnDsfldsintoSession()
        Dim StrScrID As String
        Try
            ' Stored under the screen id plus "Dsflds". The BtnParent replay in Page_Load reads
            ' this same key.
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrScrID + "Dsflds") Is Nothing Then
                Session.Add(StrScrID + "Dsflds", dsFlds)
            Else
                Session(StrScrID + "Dsflds") = dsFlds
            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : GetDsfldsFrmSession 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                      
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub GetDsfldsFrmSession()
        Dim StrScrID As String

        Try
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Unlike the entity restore, there is no fallback here. If the key is missing, dsFlds
            ' stays as it was, so postbacks depend on an earlier load having stored the dataset.
            If Not Session(StrScrID + "Dsflds") Is Nothing Then
                dsFlds = DirectCast(Session(StrScrID & "Dsflds"), DataSet)
            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try

    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcRefreshSessions 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                      
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcRefreshSessions()
        '#Region "Refresh Session for Values"
        Try
            ' The browser language wins when it is present. Otherwise the branch's default
            ' language is used.
            If Not IsNothing(Session("evUsrBrwLang")) Then strlang = Session("evUsrBrwLang") Else strlang = Session("evBrDefLangId")
            ' The header shows the business date from the session, while the status panel shows
            ' the server's current date.
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date

        Catch Ex As Exception
            ' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcAsgnEntValues 
    '** Created Date                     : 28 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                      
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcAsgnEntValues()
        '#Region "Refresh Session for Values"
        Try
            ' Fills the page header from the hidden page value (menu id, screen id, menu path) and
            ' from session values for bank, branch, company, product and user.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = CType(Session("evCmpName"), String)
            tdPrdDesc.InnerText = CType(Session("evPrdDesc"), String)
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch Ex As Exception
            ' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcExecuteAction 
    '** Created Date                     : 08 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                               
    '**
    '** Description                      : Subroutine executes form during the execute
    '**                                    action from toolbar
    '** 
    '** Called From                      :                                       
    '** 
    Private Sub ProcExecuteAction()
        '#Region " Variable Declaration "

        Dim blnReturnValue As Object
        Dim dr As DataRow
        Dim StrUrl As String
        '#End Region
        Try
            '#Region " FnExecuteValues() For set to DB  "
            blnReturnValue = FnExecuteValues()
            ' FnExecuteValues returns the OM status. Anything other than "-1" shows the returned
            ' message with the current toolbar code.
            If blnReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
            Else
                ' On success, the report address is read from the URL column of the TBLCONTROLDEF
                ' row as the OM reply left it, and opened in a browser window.
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                StrUrl = CType(dr("URL"), String)
                ProcGenerateRpt(StrUrl)
                dr = Nothing
                FnFocusToFirstCtl()
            End If
        Catch Ex As Exception
            ' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '*** Description                      : 
    '** 
    Private Sub ProcClearAction()
        Try
            ' The dataset is cleared before the controls, so a later FnRetriveFromDs cannot bring
            ' the old values back.
            FnClearDataset()
            FnClearCtls()
            FnFocusToFirstCtl()
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : FnChangeToPreTBAction 
    '** Created Date                     :                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                              
    '** Description                      : 
    '** Called From                      :                                       
    '** 
    Private Sub FnChangeToPreTBAction()
        '#Region " variable Declaration "
        Dim StrTB As String
        Dim StrTmpScrType As String
        '#End Region
        Try
            '#Region " Register Script for Old toolbar Action "
            If ViewState("ScrType") <> Nothing Then StrTmpScrType = ViewState("ScrType") Else StrTmpScrType = "N"
            ' Uses the screen type taken from Session on load, or "N" when there is none. The
            ' toolbar is rebuilt and its buttons reset for that type.
            HdnScrType.Value = Trim(StrTmpScrType)
            StrTB = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrTmpScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrTmpScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrTB)
            '#End Region
        Catch Ex As Exception
            ' Error Handler
            Throw
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : SetFocus 
    '** Created Date                     :                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                              
    '** Description                      : 
    '** Called From                      :                                       
    '** 
    Private Sub SetFocus(ByVal ctrl As String)
        '#Region " SetFocus() "
        Try
            Dim strscript As String
            ' The control id goes into document.getElementById. The fixed key "focus" means the
            ' first focus script registered in a request wins and later SetFocus calls in the same
            ' request are ignored.
            strscript = "<SCRIPT language='javascript'>document.getElementById('" & ctrl & "').focus() </SCRIPT>"
            RegisterStartupScript("focus", strscript)
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcRegStartOMTask 
    '** Created Date                     : 26 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        '#Region " Register Script for OM Task Group Properties "
        Dim StrOMTaskGroupProp As String
        Try
            ' The task-group text is wrapped in script tags. "DefaultOMTask" is used when "OMTask"
            ' is already taken in this request, so both sets render.
            StrOMTaskGroupProp = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrOMTaskGroupProp)
            Else
                RegisterStartupScript("DefaultOMTask", StrOMTaskGroupProp)

            End If
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcClearOMTaskDS 
    '** Created Date                     : 26 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim drOMTask As DataRow
        Dim i As Integer
        Try
            ' Blanks every OM task column in every row. Instructions from the last reply are not
            ' applied again, and FnOMTaskGroupsProp skips rows whose CTLID is empty.
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drOMTask = dsFlds.Tables("TBLOMTASK").Rows(i)
                drOMTask("CTLID") = ""
                drOMTask("ENABLE") = ""
                drOMTask("VISIBLE") = ""
                drOMTask("READONLY") = ""
                drOMTask("ROWHIDE") = ""
                drOMTask("CLEARCTL") = ""
                drOMTask("FOCUSTOCTRL") = ""
                drOMTask = Nothing
            Next
        Catch Ex As Exception
            ' Error Handler
            Throw
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcAsgnCaptn 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        '#Region "  Variable Declaration "
        Dim StrCtlname As String
        Dim i As Integer
        Dim xmlNodeList As XmlNodeList
        Dim xmlNode As XmlNode
        '#End Region
        Try


            For i = 0 To DView.Count - 1
                StrCtlname = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(i)("Name"), StrCtlname.Length + 2) & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrCtlname)
                If Not IsNothing(xmlNode) Then
                    ' The caption is written to the first PageCtlCaption element that sits next to
                    ' the matched PageCtlName.
                    xmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = DView.Item(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcGenerateRpt 
    '** Created Date                     : 19 Mar 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        '#Region " GenerateRpt(ByVal StrRPTName As String) "
        Try
            Dim strScript As String
            ' Backslashes are doubled so the path survives inside a single-quoted JavaScript
            ' string: a\b becomes a\\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The fixed window name 'OpenReport' makes the browser reuse one named window for
            ' repeated reports instead of opening a new one each time.
            strScript = "<script language='javascript'>" & "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)
        Catch Ex As Exception
            '' Error Handler
            Throw
        End Try
        '#End Region
    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : ProcAsgnValToCaptn 
    '** Created Date                     : 20 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim StrScrID As String
        Try
            ' The resource prefix is taken from the first segment of the hidden page value. With
            ' "M10" in that segment, the page title resource key is "M10_PGCaption".
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Each label gets the resource text when there is text and a matching caption node,
            ' and the English default otherwise. The same call writes the chosen text into the
            ' caption XML.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Sub Ledger Report", "PGCaption", objTdll.FNReadResource(StrScrID + "_PGCaption", strlang, "CAPTION"))
            LTXTToHeadCode.Text = FnAsgnCaptn(xmlDoc, "To HeadCode", "ToHeadCode", objTdll.FNReadResource(StrScrID + "_ToHeadCode", strlang, "CAPTION"))
            LTXTFromYear.Text = FnAsgnCaptn(xmlDoc, "From year", "FromYear", objTdll.FNReadResource(StrScrID + "_FromYear", strlang, "CAPTION"))
            LTXTToYear.Text = FnAsgnCaptn(xmlDoc, "To Year", "ToYear", objTdll.FNReadResource(StrScrID + "_ToYear", strlang, "CAPTION"))
            LTXTFromHeadCode.Text = FnAsgnCaptn(xmlDoc, "From HeadCode", "FromHeadCode", objTdll.FNReadResource(StrScrID + "_FromHeadCode", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "BranchID", "BrID", objTdll.FNReadResource(StrScrID + "_BrID", strlang, "CAPTION"))
            LCBOFromMonth.Text = FnAsgnCaptn(xmlDoc, "From Month", "FromMonth", objTdll.FNReadResource(StrScrID + "_FromMonth", strlang, "CAPTION"))
            LCBOToMonth.Text = FnAsgnCaptn(xmlDoc, "To Month", "ToMonth", objTdll.FNReadResource(StrScrID + "_ToMonth", strlang, "CAPTION"))
        Catch Exp As Exception
            Throw
        End Try


    End Sub
    '** ********************************************************************************
    '** Subroutine Name                  : FnGetIt 
    '** Created Date                     : 20 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnGetIt()
        '#Region "GetIt()"
        Try
            Dim objDT As Collection
            ' The typed keywords are read from the posted form and uppercased before the lookup.
            Dim HlpKeywords As String = Request.Form("txtGetIt").ToUpper
            objDT = New Collection
            ' Nothing comes back when the keywords match no screen. In that case focus returns to
            ' the GetIt box and nothing else changes.
            objDT = objUIFunctions.FnGetItCommon(HlpKeywords, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            'Case when User enter wrong key fields
            If IsNothing(objDT) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            ' Set before navigation so the target page's Page_Load runs FnGetItAction on its first
            ' load.
            Session("BtnTriggered") = "btnGetIt"
            Dim tmpstr As String
            ' HasValues = -1 means the lookup resolved to a target screen with its details.
            If objDT("HasValues") = -1 Then
                tmpstr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = objDT("MnuId") + "|"
                HdnPageQryStrVal.Value += objDT("ScreenId") + "|"
                HdnPageQryStrVal.Value += objDT("MenuPath") + "|"
                HdnPageQryStrVal.Value += objDT("AccessRights")
                ' The target screen's "CALLED" entry is acronym, screen type, mode and key fields
                ' joined with StrSeperator. With a delimiter of "~" it would read "ACR~N~E~K1".
                ' ProcRetKeyFldValFrmSes later reads the mode from the third element.
                Session(objDT("ScreenId") & "CALLED") = objDT("ScrAcronym") + StrSeperator
                Session(objDT("ScreenId") & "CALLED") += objDT("ScrType") + StrSeperator
                Session(objDT("ScreenId") & "CALLED") += objDT("Mode") + StrSeperator
                Session(objDT("ScreenId") & "CALLED") += objDT("KeyFields")
                ' The mode is also stored alone. FnGetItAction makes it the target's operation
                ' tag.
                Session(objDT("ScreenId") & "PrntTlBarAXN") = objDT("Mode")
                ' With more than one split part, screen types "EV" and "N" register the returned
                ' PageType text as a startup script, and "EV" also leaves the one-shot screen type
                ' in Session. Every other case redirects.
                If objDT("SplitLength") > 1 Then
                    Select Case UCase(objDT("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objDT("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", objDT("PageType"))
                        Case Else
                            ' The False argument keeps the response running after Redirect, so the
                            ' hidden value is still restored below.
                            Response.Redirect(objDT("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objDT("PageType"), False)
                End If
                HdnPageQryStrVal.Value = tmpstr
            End If
        Catch Exp As Exception
            '' Error Handler
            Throw
        End Try
        '#End Region
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnChangeColValues
    '** Created Date                     : 17 Aug 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Dim i As Integer
        Dim tmpstr As Object
        Try
            ' A VB Collection cannot replace an item, so "INNERTEXT" is removed and added again.
            ' Every slot with a matching name is updated. An unknown name changes nothing and
            ' raises no error.
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    tmpstr = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    ' Append joins the old and new values, so "AB" appended with "C" gives "ABC".
                    If Append Then
                        ColnEntVar(i).Add(tmpstr + ItemValue, "INNERTEXT", , )
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT", , )
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnRtnColValue
    '** Created Date                     : 17 Aug 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim i As Integer
        Try
            ' Returns "" when the collection is missing or the name is not found. The first
            ' matching slot wins. Right after procInitEntVar, "evOprtnTag" gives "Z".
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) Then Exit Function
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                    Exit Function
                End If
            Next
        Catch
            Throw
        End Try

    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnIsMsgTypeExist
    '** Created Date                     : 17 Aug 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim objXmlDoc As New XmlDocument
        Dim objXmlNode As XmlNode
        Dim objXmlNodeList As XmlNodeList
        Dim intValue As Integer
        Try
            ' Counts children of the ERRMSG root named MsgType. Callers uppercase both the message
            ' and the type, so an element written as "Validations" matches "VALIDATIONS". The
            ' result stays False when there are none.
            objXmlDoc.LoadXml(StrXML)
            objXmlNode = objXmlDoc.SelectSingleNode("ERRMSG")
            objXmlNodeList = objXmlNode.SelectNodes(MsgType)
            intValue = objXmlNodeList.Count
            If intValue > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch Exp As Exception
            Throw
        End Try

    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnMsgBoxSettings
    '** Created Date                     : 17 Aug 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Dim oXmlNod1 As XmlElement
        Try
            'XML with the attribute set for Msg types & MsgBox Settings
            'and set the BtnsSet variable accordingly
            oXmlNod1 = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = oXmlNod1("BTNTYPE").InnerText
            StrDefFocus = oXmlNod1("DEFFOCUS").InnerText
            StrDefEvent = oXmlNod1("DEFEVENT").InnerText
            oXmlNod1 = Nothing
        Catch Exp As Exception
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnShowMsgPage
    '** Created Date                     : 04 Jan 2007                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim XMLErrMsgScript As XmlNode
        Dim ErrMsgScript As String
        Dim domDoc As New XmlDocument
        Dim Focussettings, EventSettings, BtnSettings, StrTmpScrType As String
        Try
            domDoc.LoadXml(StrRtnErrMsg)
            XMLErrMsgScript = domDoc.SelectSingleNode("ERRMSG")
            ' Box settings sent in the message take priority. Otherwise actions "E", "PB" and "Z"
            ' get "ok" for all three. Other actions leave them Nothing, which becomes empty text
            ' in the script.
            If XMLErrMsgScript.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(domDoc, BtnSettings, Focussettings, EventSettings)
            Else
                Select Case Action
                    Case "E", "PB", "Z"
                        BtnSettings = "ok"
                        Focussettings = "ok"
                        EventSettings = "ok"
                End Select
            End If
            ' The script is left open so the branches below can add toolbar calls before it is
            ' closed.
            ErrMsgScript = "<SCRIPT language='javascript'>FnDispMsg('" & StrRtnErrMsg & "','','','" & BtnSettings & "', 'Alert',true,'" & Focussettings & "','" & EventSettings & "');"
            ' With AfterTbAction set and a Process message present, FnAfterTBaction is added for
            ' the current screen type. Otherwise a Validations message puts ToolTxt back to the
            ' previous action and rebuilds the toolbar.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                If ViewState("ScrType") <> Nothing Then StrTmpScrType = ViewState("ScrType") Else StrTmpScrType = "N"
                HdnScrType.Value = Trim(StrTmpScrType)
                ErrMsgScript += "FnAfterTBaction('" & Trim(StrTmpScrType) & "');"

            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then

                '** Set the Toolbar Action to Previous Status
                ToolTxt.Value = ViewState("PreTBAction")
                '** Change the ToolBar Buttons to Previous Status
                If ViewState("ScrType") <> Nothing Then StrTmpScrType = ViewState("ScrType") Else StrTmpScrType = "N"
                HdnScrType.Value = Trim(StrTmpScrType)
                ErrMsgScript += "objTB.Build('" & Trim(StrTmpScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrTmpScrType) & "');"
            End If

            ErrMsgScript += "</SCRIPT>"
            ' The key "ErrorMsg" is fixed, so only the first message script registered in a
            ' request is rendered.
            RegisterStartupScript("ErrorMsg", ErrMsgScript)
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnRetPageHdnVal
    '** Created Date                     : 08 Jan 2007                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '**
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim strArr(4) As String
        Try
            ' Part is 1-based. "M10|S20|Reports|R" with part 2 gives "S20". Part 5 gives ""
            ' because only four parts exist. An empty value splits into one empty element, so part
            ' 1 gives "" and any higher part also gives "".
            strArr = Split(Value, "|")
            If strArr.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = strArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnInitScrSessions
    '** Created Date                     : 08 Jan 2007                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :    
    '** Called From                      :                                       
    '**
    Private Function FnInitScrSessions()
        Dim StrPageHdnVal As String
        Dim strReportCode As String
        Try
            ' Each of the four parts comes from its query-string key when that key is present.
            ' Otherwise the part is kept from the previous hidden value. "?MID=M10&SCR=S20" over
            ' "A|B|Reports|R" gives "M10|S20|Reports|R".
            StrPageHdnVal = HdnPageQryStrVal.Value
            ' A missing query-string key returns Nothing, which VB compares as equal to "", so it
            ' falls back just like an empty value.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 4)
            End If
            ' HdnStrTag receives the access-rights part only when that part is non-empty.
            ' Otherwise it keeps its posted value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            End If

            ' A ReportId in the query string replaces the session report code. procInitEntVar then
            ' copies it into evRptCode.
            If Request.QueryString("ReportId") <> "" Then
                strReportCode = Request.QueryString("ReportId")
                Session("evRptCode") = strReportCode
            End If

        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Function Name                  : FnRtnBlnValue
    '** Created Date                     : 05 Feb 2007                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' Late-bound on Checked, so any control with a Boolean Checked property works. The
            ' result is "Y" when checked and "N" otherwise.
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnSetBlnValue
    '** Created Date                     : 05 Feb 2007                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '**
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only an exact "Y" checks the control. "y", "" or any other text clears it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnChkDBNull
    '** Created Date                     : 08 Jan 2008                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :
    '** Called From                      :                                       
    '**
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            ' DBNull becomes "" for "String" and 0 for the numeric type names. The type name is
            ' compared after trimming and uppercasing, so "string" also matches.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are removed and the result is trimmed. " a\r\nb " becomes "ab", and a
            ' DBNull Int32 comes back as "0".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnGetItAction
    '** Created Date                     : 08 Jan 2007                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnGetItAction()
        Dim strTempVar As String
        Try
            ' Both handoff keys must exist for this screen id. The parent's action becomes the
            ' operation tag, and the CALLED string decides whether Execute runs again. PreRender
            ' then removes both keys.
            strTempVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strTempVar + "PrntTlBarAXN") Is Nothing Then
                If Not Session(strTempVar + "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strTempVar + "PrntTlBarAXN"))
                    ProcRetKeyFldValFrmSes((Session(strTempVar + "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Function Name                  : FnOMTaskGroupsProp
    '** Created Date                     : 18 Sep 2012
    '** Modified By                      :                               
    '** Modificaion Date                 : 
    '** Description                      : 
    '** Called From                      :                                       
    '**
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String

        Dim i As Integer
        Dim strOMTaskProp As String
        Try
            ' One FnTaskGroupsProp(...) call line is produced for each row with a control id. The
            ' flags are trimmed and lowercased. A row with CTLID "TXTBrID", ENABLE "N" and the
            ' rest empty gives FnTaskGroupsProp('TXTBrID','n','','','','').
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1 'TBLOMTASK
                Dim drOMTask As DataRow
                drOMTask = dsFlds.Tables("TBLOMTASK").Rows(i)
                Dim StrCtlID, StrEnable, StrVisible, StrReadOnly, StrRowHide, StrClearCtl, StrFocusToCtrl As String
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(drOMTask("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(drOMTask("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(drOMTask("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(drOMTask("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(drOMTask("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(drOMTask("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(drOMTask("FOCUSTOCTRL"), "String"))
                If StrCtlID <> "" Then
                    strOMTaskProp += "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" + vbCrLf
                    ' A focus target is stored in ViewState and requested at once. Because
                    ' SetFocus uses one fixed script key, the first focus requested in a request
                    ' is the one that takes effect.
                    If StrFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        SetFocus(StrFocusToCtrl)
                    End If
                End If

                drOMTask = Nothing
            Next
            ' If no row has a control id, nothing was ever appended and Nothing is returned. The
            ' caller's <> "" test treats that as empty.
            Return strOMTaskProp
        Catch

            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnGetOMTaskGroup
    '** Created Date                     : 26 Mar 2005                            
    '** Modified By                      : if postback then register it in start srcipt             
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim OMTaskGroupsScript As String
        Try
            ' The script is kept in ViewState("OMTaskGroup"), so Page_Load registers it again on
            ' every later postback until a new reply replaces it.
            OMTaskGroupsScript = FnOMTaskGroupsProp(dsFlds)
            If OMTaskGroupsScript <> "" Then
                '#Region " Registers the code into end script block "
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = OMTaskGroupsScript
                    ProcRegStartOMTask(OMTaskGroupsScript)
                Else
                    ViewState("OMTaskGroup") = OMTaskGroupsScript
                    ProcRegStartOMTask(OMTaskGroupsScript, True)
                End If
                '#End Region
            End If
        Catch Exp As Exception
            Throw
        End Try

    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnAsgnCaptn
    '** Created Date                     : 30 Apr 2007                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '**
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        '#Region " FnAsgnCaptn() "
        Dim isapplied As Boolean
        Try
            isapplied = False
            ' For strings VB treats Nothing and "" as equal, so a missing or empty resource both
            ' fall back to the English default.
            If ResValue <> Nothing Then
                Dim xmlNode As XmlNode
                Dim xmlNodeList As XmlNodeList
                Dim strXMLNode As String
                ' Finds the Table element whose PageCtlName equals StrName. This relies on the
                ' DETAIL/Table/PageCtlName shape produced by FnXMLforCaption.
                strXMLNode = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(strXMLNode)
                If Not IsNothing(xmlNode) Then
                    xmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = ResValue
                        isapplied = True
                    End If
                End If
            End If
            ' The resource text is returned only when it was also written into the caption XML, so
            ' the label and the XML sent to objOMan stay the same.
            If isapplied Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            '' Error Handler
            Throw
        End Try
        '#End Region
    End Function
    '** ********************************************************************************
    '** Function Name                  : FnAssgnSessValFrmOM
    '** Created Date                     : 14 Dec 2011                            
    '** Modified By        
    '** Modificaion Date                 :                                       
    '** Description       : Each value that want to be set in session should be sent from OM as OMSessionValue separated with commas (,)                  
    '** Called From                      :                                       
    '** 
    Private Function FnAssgnSessValFrmOM()
        Dim iCount, strLen As Integer
        Dim arrFields(), arrArr() As String
        Try
            ' evOMSessionValue holds comma-separated "name|value" entries. "evA|1,evB|2" sets
            ' Session("evA") = "1" and Session("evB") = "2". Empty entries and entries with an
            ' empty name are skipped.
            If FnRtnColValue("evOMSessionValue") <> "" Then
                arrFields = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                strLen = arrFields.Length - 1
                For iCount = 0 To strLen
                    If arrFields(iCount) <> "" Then
                        ' The ReDim is replaced at once by the array FnSplit returns, so that
                        ' array's own length is what counts.
                        ReDim arrArr(2)
                        arrArr = FnSplit(arrFields(iCount), "|")
                        If arrArr(0) <> "" Then
                            Session(arrArr(0)) = arrArr(1)
                        End If
                    End If
                Next

            End If

        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnSplit
    '** Created Date                     : 14 Dec 2011                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description        : Created a splitter function to split based on the delimiter                              
    '** Called From                      :                                       
    '** 
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim arrVal As String()
            ' Uses the VB Split function, so an empty value gives one empty element and the result
            ' is never empty.
            arrVal = Split(Value, Splitter)
            Return arrVal
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnCtlSpecTasks
    '** Created Date                     :                             
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    Private Function FnCtlSpecTasks(ByVal CtlID As String)

        'This will be automatically called when UI is changed from entity point, or manually called from Screen layer
        Try
            ' Refills a month combo named by its control id. Any other id does nothing.
            Select Case CtlID
                Case "CBOFromMonth"
                    FnFillcombo(CBOFromMonth, "FASLdgr")
                Case "CBOToMonth"
                    FnFillcombo(CBOToMonth, "FASLdgr")

            End Select

        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                 : FnFillcombo
    '** Created Date                     : 20 Apr 2005                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    Private Function FnFillcombo(ByVal ctrlName As System.Web.UI.WebControls.DropDownList, ByVal strPurpose As String)
        Dim StrPrevCText, StrPrevCValue As String
        Dim dt As DataTable
        Dim intColCnt, rowCnt As Integer
        Dim dsTmp As DataSet
        Try
            ' "<Select>" and "" are what gets selected again after a refill when nothing was
            ' selected before.
            StrPrevCText = "<Select>"
            StrPrevCValue = ""
            ' Refreshes evDateTime so the list request carries the current date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            ' The entity variables and dataset are sent as XML with the purpose code, and the list
            ' XML that comes back is turned into a DataSet.
            dsTmp = objTdll.FnXMLToDS((objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))), "")
            ' The current selection is saved before Items.Clear so it can be restored after the
            ' refill.
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrPrevCText = ctrlName.SelectedItem.Text
                StrPrevCValue = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()
            ' A "<Select>" item with value "" always comes first. The combos therefore always have
            ' a selected item, which FnAssignToDataset reads.
            ctrlName.Items.Add(New WebControls.ListItem("<Select>", ""))
            If dsTmp.Tables.Count > 0 Then
                dt = dsTmp.Tables(0)
                If dt.Rows.Count > 0 Then
                    ' With two or more columns, column 0 is the text and column 1 the value, so a
                    ' row ("January", "01") shows January and stores 01. With one column, that
                    ' column is both text and value.
                    intColCnt = dt.Rows.Count - 1
                    For rowCnt = 0 To intColCnt
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New  _
                                               WebControls.ListItem(CType(dt.Rows(rowCnt)(0), String),  _
                                                                    CType(dt.Rows(rowCnt)(1), String)))
                        Else
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(CType(dt.Rows(rowCnt)(0), String), CType(dt.Rows(rowCnt)(0), String)))
                        End If
                    Next
                End If
                dt = Nothing
            End If
            ' Selects the saved value again, so a choice of "03" survives a refill. An empty saved
            ' value selects "<Select>".
            ctrlName.Items.FindByValue(CType(FnChkDBNull(StrPrevCValue, "String"), String)).Selected = True
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : ProcRetKeyFldValFrmSes
    '** Created Date                     : 30 Apr 2007                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : OnGetit this procedure checks for called session and if called 
    '**                                    session prefix is an entry then retrive the key fields by running
    '**                                    the value toolbaraction as "E"
    '** Called From                      :                                       
    '** 
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim arrValue() As String
        Dim strTbAction As String
        Try
            ' The CALLED string is split on the shared delimiter, and its third element is the
            ' mode. Mode "E" runs Execute with the stored key fields, any other mode is handled as
            ' Clear ("L"), and the replay writes no audit row.
            arrValue = Split(KeyWords, StrSeperator)
            If arrValue.Length > 1 Then
                strTbAction = arrValue(2)
                If strTbAction = "E" Then
                    ToolTxt.Value = arrValue(2)
                Else
                    ToolTxt.Value = "L"
                End If
                FnToolbarActions(ToolTxt.Value, True)
            Else
                ' When the string has fewer than two parts, no toolbar action runs and ToolTxt is
                ' set to "Z".
                ToolTxt.Value = "Z"
            End If


        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnInitDataset
    '** Created Date                     : 08 Jan 2008
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnInitDataset()
        '#Region "Variable Declarations"
        Dim drFlds As DataRow
        Dim dcFldCols As DataColumnCollection
        '#End Region
        Try
            ' ------------header fields --------------...............
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            '''' dsFlds for Control Property Table
            dsFlds.Tables.Add("TBLCONTROL")
            ' A row is added before the columns exist. Columns added later start as DBNull in that
            ' row, and FnChkDBNull turns DBNull into "" when the row is read.
            drFlds = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            dcFldCols = dsFlds.Tables("TBLCONTROL").Columns

            With dcFldCols
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("FromMonth", Type.GetType("System.String"))
                .Add("ToMonth", Type.GetType("System.String"))
                .Add("FromYear", Type.GetType("System.String"))
                .Add("ToYear", Type.GetType("System.String"))
                .Add("FromHeadCode", Type.GetType("System.String"))
                .Add("ToHeadCode", Type.GetType("System.String"))
            End With
            '''' dsFlds for Control Definition Table
            dsFlds.Tables.Add("TBLCONTROLDEF")
            ' TBLCONTROLDEF holds the header key and the report URL that ProcExecuteAction opens.
            drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            dcFldCols = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcFldCols
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))

            End With
            ''' dsFlds for OMTask
            dsFlds.Tables.Add("TBLOMTASK")
            ' TBLOMTASK carries per-control instructions from the OM layer, which
            ' FnOMTaskGroupsProp turns into client script.
            drFlds = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            dcFldCols = dsFlds.Tables("TBLOMTASK").Columns
            With dcFldCols
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnAssignToDataset
    '** Created Date                     : 08 Jan 2008
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnAssignToDataset()
        Dim drFlds As DataRow
        Try
            ' Adds row 0 if it is missing, then copies every input control into it. Month values
            ' come from the selected items.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                '' Add Rows
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BrID") = TXTBrID.Text
                .Item("FromMonth") = CBOFromMonth.SelectedItem.Value
                .Item("ToMonth") = CBOToMonth.SelectedItem.Value
                .Item("FromYear") = TXTFromYear.Text
                .Item("ToYear") = TXTToYear.Text
                .Item("FromHeadCode") = TXTFromHeadCode.Text
                .Item("ToHeadCode") = TXTToHeadCode.Text

            End With
            ''
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                '''''Add Rows
                drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' The header key and the report URL travel between requests in hidden fields, and
                ' are copied back into the dataset before each OM call.
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                'Add Rows
                drFlds = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            End If
            ' Task columns are blanked before the request, so only properties in the new reply are
            ' applied.
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnRetriveFromDs
    '** Created Date                     : 08 Jan 2008
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnRetriveFromDs()
        Dim drFlds As DataRow
        Try
            ' The status-bar texts come from entity variables set by the last OM reply.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            'Control Definition Start
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                '' Add Rows
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOprBrID.Value = CType(FnChkDBNull(.Item("OprBrID"), "String"), String)
                TXTBrID.Text = CType(FnChkDBNull(.Item("BrID"), "String"), String)
                ' ClearSelection is required before selecting by value, because a DropDownList
                ' with two selected items throws when it renders. An empty stored value selects
                ' "<Select>".
                CBOFromMonth.ClearSelection()
                CBOFromMonth.Items.FindByValue(CType(FnChkDBNull(.Item("FromMonth"), "String"), String)).Selected = True
                CBOToMonth.ClearSelection()
                CBOToMonth.Items.FindByValue(CType(FnChkDBNull(.Item("ToMonth"), "String"), String)).Selected = True
                TXTFromYear.Text = CType(FnChkDBNull(.Item("FromYear"), "String"), String)
                TXTToYear.Text = CType(FnChkDBNull(.Item("ToYear"), "String"), String)
                TXTFromHeadCode.Text = CType(FnChkDBNull(.Item("FromHeadCode"), "String"), String)
                TXTToHeadCode.Text = CType(FnChkDBNull(.Item("ToHeadCode"), "String"), String)

            End With
            ''Control Definition End
            ''Header Starts
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                '' Add Rows
                drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
                HDN_URL.Value = CType(FnChkDBNull(.Item("URL"), "String"), String)

            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                'Add Rows
                drFlds = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            End If
            ' Also registers the client task properties found in the dataset.
            Call FnGetOMTaskGroup(dsFlds)
            'Header Ends
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnClearCtls
    '** Created Date                     : 08 Jan 2008
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnClearCtls()
        Try
            'OPR_BrID
            HDNOprBrID.Value = ""
            'BrID
            TXTBrID.Text = ""
            ' FromMonth
            CBOFromMonth.ClearSelection()
            'ToMonth
            CBOToMonth.ClearSelection()
            ' FromYear
            TXTFromYear.Text = ""
            'ToYear
            TXTToYear.Text = ""
            'FromHeadCode
            TXTFromHeadCode.Text = ""
            'ToHeadCode
            TXTToHeadCode.Text = ""
            ' The hidden header key and URL are cleared along with the visible inputs.
            ' ClearSelection on the combos shows their first item, "<Select>".
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnFocusToFirstCtl
    '** Created Date                     : 08 Jan 2007
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnFocusToFirstCtl()
        Try
            ' Focus is requested only when the branch id box is enabled. The first focus script in
            ' a request wins.
            If TXTBrID.Enabled Then SetFocus("TXTBrID")
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '**   Name                           : FnGetOrSetAddDet
    '** Created Date                     : 08 Jan 2008
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      :                                        
    '** Called From                      :                                       
    '** 
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                ' Copies one cell of row 0 into Hdnxml when SetXml is True. False does nothing.
                Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0)(CtlName), String)
            End If


        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '*************************************************************************************************
    '** Subroutine Name                  : FnClearDataset                             
    '** Created Date                     : 08 Jan 2008                                 
    '** Modified By                      :                                                                 
    '** Modificaion Date                 :                                           
    '** Description                      :                                            
    '** Called From                      :                                           
    '** 
    '** Contains                         : 
    '*************************************************************************************************
    Public Function FnClearDataset()
        Try
            Dim drFlds As DataRow

            ' Same structure as FnAssignToDataset, but every value is set to "" rather than copied
            ' from a control, so the cleared state holds empty text, not DBNull.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                '' Add Rows
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OprBrID") = ""
                .Item("BrID") = ""
                .Item("FromMonth") = ""
                .Item("ToMonth") = ""
                .Item("FromYear") = ""
                .Item("ToYear") = ""
                .Item("FromHeadCode") = ""
                .Item("ToHeadCode") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                '''''Add Rows
                drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                'Add Rows
                drFlds = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            End If
            ' Blanks the task columns too, so old control properties are not applied after a
            ' clear.
            ProcClearOMTaskDS(dsFlds)    '' clear OMTask statuses
        Catch
            ' ''Error handler
            Throw
        End Try
    End Function
    '*************************************************************************************************
    '** Function Name                    : FnExecuteValues
    '** Created Date                     : 08 Jan 2008                                 
    '** Modified By                      :                                                                 
    '** Modificaion Date                 :                                           
    '** Description                      :                                            
    '** Called From                      :                                           
    '** 
    '** Contains                         : 
    '*************************************************************************************************
    Public Function FnExecuteValues()
        ' Runs first and outside the Try, so the dataset holds the control values before the XML
        ' is built. Its return value is replaced below by the OM status.
        FnExecuteValues = FnAssignToDataset()
        Dim strRetValue() As String
        Try
            'Audit trail
            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            ' The full entity and dataset XML goes to FnSetToDB with the override flag. Element 0
            ' of the result is the status ("-1" for success), and element 1 is the reply XML.
            strRetValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is handed to FuncGetXMLString together with the entity collection, the
            ' dataset, the return-message holder and the schema. The code that follows reads those
            ' same fields as the outcome of this call.
            objXmlMsg.FuncGetXMLString(strRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strRetValue(0)
            ' Runs after the reply has been applied, so tasks named in the new evTaskName are sent
            ' to the client and stored.
            FnExecuteTask()
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '*************************************************************************************************
    '** Function Name                    : FnUIEventRtnFuncs
    '** Created Date                     : 08 Jan 2008                                 
    '** Modified By                      :                                                                 
    '** Modificaion Date                 :                                           
    '** Description                      :                                            
    '** Called From                      :                                           
    '** 
    '** Contains                         : 
    '*************************************************************************************************
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Dim strRetValue() As String
        Try
            ' Same request-and-reply sequence as FnExecuteValues, but as a UI event: the control
            ' and event names go to FnCallFrmUIEvent, and the override flag is always False.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            strRetValue = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, False)
            objXmlMsg.FuncGetXMLString(strRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strRetValue(0)
            FnExecuteTask()
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '*************************************************************************************************
    '** Function Name                    : FnPageInitFuncs
    '** Created Date                     : 08 Jan 2008                                 
    '** Modified By                      :                                                                 
    '** Modificaion Date                 :                                           
    '** Description                      :                                            
    '** Called From                      :                                           
    '** 
    '** Contains                         : 
    '*************************************************************************************************
    Public Function FnPageInitFuncs() As String
        Dim strRetValue() As String
        Try
            ' Page initialisation sends the freshly built entity variables and the empty dataset,
            ' and does not copy control values first. Element 0 of the result is the status that
            ' Page_Load tests against "-1".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString())
            strRetValue = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False)
            objXmlMsg.FuncGetXMLString(strRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strRetValue(0)
            FnExecuteTask()
        Catch
            '' Error Handler
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnSplitTaskGrp
    '** Created Date                     : 11 Oct 2011                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                               
    '** Description                      : 
    '**                                    
    '** 
    '** Called From                      :                                       
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim i, intLen As Integer
        Dim arrValue() As String

        Try
            ' Task names are separated by "|". With a function name, "T1|T2" builds
            ' FnExecuteTasks('T1');FnExecuteTasks('T2');. With "" each name goes to
            ' FnExeCuteServerTasks, and the return stays Nothing.
            arrValue = Split(Value, "|")
            intLen = arrValue.Length - 1
            For i = 0 To intLen
                If FnName <> "" Then
                    FnSplitTaskGrp &= FnName & "('" & arrValue(i) & "');"
                Else
                    FnExeCuteServerTasks(arrValue(i))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnExecuteTask
    '** Created Date                     : 11 Oct 2011                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                              
    '** Description                      : 
    '**                                    
    '** 
    '** Called From                      :                                       
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim strScript As String
        Try
            ' The task list is kept in ViewState and nothing happens when it is empty. Otherwise
            ' the client calls are registered under "ExecuteTask", or under "DefaultExecuteTask"
            ' when PreRender is the caller.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                strScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", strScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strScript)

                End If
                ' Server-side task handling follows the client registration, and the entity
                ' collection is stored again afterwards.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            ' Error Handler
            Throw
        End Try

    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnXMLforCaption
    '** Created Date                     : 08 Jan 2008                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                                       
    '** Description                      : XML contents for Page Control Captions    
    '** Called From                      :                                       
    '** 
    Public Function FnXMLforCaption() As String
        Try
            ' Default English captions, one Table element per PageCtlName. FnAsgnCaptn finds its
            ' nodes with DETAIL/Table[PageCtlName='…'], so a new caption needs a Table element of
            ' this shape with a matching name.
            Return "<DETAIL>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>BranchID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromHeadCode</PageCtlName>    <PageCtlCaption>From HeadCode</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromMonth</PageCtlName>    <PageCtlCaption>From Month</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromYear</PageCtlName>    <PageCtlCaption>From year</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>opbrid</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Sub Ledger Report</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToHeadCode</PageCtlName>    <PageCtlCaption>To HeadCode</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToMonth</PageCtlName>    <PageCtlCaption>To Month</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToYear</PageCtlName>    <PageCtlCaption>To Year</PageCtlCaption>  </Table></DETAIL>"
         Catch
            '' Error Handler
            Throw
        End Try

    End Function
    '** ********************************************************************************
    '** Subroutine Name                  : FnExeCuteServerTasks
    '** Created Date                     : 11 Oct 2011                            
    '** Modified By                      :                               
    '** Modificaion Date                 :                               
    '** Description                      :
    '** Called From                      :                                       
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    
    End Function

End Class
