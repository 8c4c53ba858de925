' Runs the page lifecycle and the server-side click handlers for a page that shows or edits one
' entity record, held as a dataset plus an entity collection. Page_Load checks the login and menu
' rights, then builds or restores the dataset, the entity collection and the cached caption XML
' and schema, and writes the collection and dataset back to storage at the end. RaisePostBackEvent
' blocks every click handler when the rights check refused the request. The click handlers pass
' toolbar codes, message answers, navigation and address dialogs to shared helpers. Page_PreRender
' clears one-shot session keys and registers the pending task and end-of-process scripts. Each
' handler publishes any exception and redirects to a common error page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page
    ' Set when the menu rights refuse this request, so that no event handler runs for it.
    Private blnMnuRefused As Boolean
#Region "Procedure : Page_Load"
    'Function/Procedure : Page_Load
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim str As String
        Dim CrtStatus() As String
        Dim StrScript As String
        Dim OPRTN As String
        Dim strretval As Object
        Try
            ' Session.Timeout is in minutes and setTimeout needs milliseconds. For example, a
            ' 20-minute timeout gives 20 * 60 * 1000 = 1,200,000 ms before the client calls
            ' FnSessionEnded.
            str = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", str)
            ' With no user id in the session, only the login redirect script is registered and
            ' loading stops. The entity collection and dataset are then not written back to
            ' storage for this request.
            If Session("evUsrId") = "" Then
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrScript)
                Exit Sub
            End If
            ' The first request works out whether this is a child page and sets up the screen
            ' sessions. Postbacks take IsChildPage back from ViewState instead of working it out
            ' again.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CType(ViewState("IsChildPage"), Boolean)
            End If
            ' The session id is stored as UNQID and used as the key for the rights check and the
            ' audit insert.
            Session("UNQID") = Session.SessionID()

            ' The page identifier is the first part of the hidden query-string value, and the
            ' current date and time are formatted with the application's date format. The result
            ' array carries the status at index 0 and the refusal message at index 1.
            CrtStatus = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any status other than "-1" stops the page, and no event handler runs for the
            ' request. The first refusal shows CrtStatus(1) and marks IsFromPostBack. The next
            ' refused request, such as the one acknowledging the message, then navigates up
            ' instead of showing the message again.
            If CrtStatus(0) <> "-1" Then
                blnMnuRefused = True
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = CrtStatus(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If

            'Screen Type is Copy from the calling screen, if screen type is blank then retain the same value, used to copy the search criteria to child screens 
            If Session("evScrType") <> Nothing And (Not Trim(Session("evScrType")) = "") Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' The entity collection must be loaded before ProcRefreshSessions and before
            ' FnRtnColValue reads evOprtnTag below, because both read from this collection.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                'set button view in Toolbar
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' When the operation tag starts with "V", the dataset already exists in the
                ' session and is read from there. Any other tag starts a new dataset and entity
                ' variables.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    'Populate values  and set tree and details row initial values.
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ' Entity values are assigned after both paths, so the controls are filled whether
                ' the dataset was new or restored.
                ProcAsgnEntValues()

                ''###CAPTION FOR MANDATORY FIELD"
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is loaded, filled in and serialised back. It is cached in
                ' ViewState together with the schema, so postbacks read both back
                ' from there without rebuilding them.
                Dim objDocument As New System.Xml.XmlDocument
                ' LoadXml throws on malformed caption XML. That exception is handled by the Catch
                ' below and sends the user to the error page.
                objDocument.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objDocument)
                StrXmlCaption = objDocument.InnerXml

                ' objOMan gets the caption and the schema here on the first load. On postbacks it
                ' gets them from ViewState in the Else branch, so both paths leave it set.
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' The audit row tagged "PageLoad" is written only on the first request, not on
                ' postbacks.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set in the session by BtnParent_ServerClick, or as "BtnUp" by
                ' btnHdnErrMsg_ServerClick on a child page. It is removed before acting on it, so
                ' the replay happens only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is kept under this page's session key
                        ' prefix. When it is empty, loading stops here and the storage calls
                        ' at the end of Page_Load are skipped.
                        OPRTN = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If OPRTN = "" Then
                            Exit Sub
                        End If
                        ' The stored operation tag is replaced with the parent's action before the
                        ' collection and dataset are reloaded, so the reloaded state matches that
                        ' action.
                        FnChangeColValues("evOprtnTag", OPRTN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The saved dataset is parked in Session("Dsflds") so it can be put
                        ' back into dsFlds below, after the toolbar action has run. The
                        ' temporary key is then removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        ' The task runs with the restored dataset. The toolbar action then runs,
                        ' and afterwards the dataset parked in Session("Dsflds") is put back and
                        ' read into the controls again.
                        FnExecuteTask(False)

                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' Only tags not starting with "V" get the toolbar setup. A child page shows the
                ' parent button and rebuilds the dataset from its session values. A top-level page
                ' shows Close and, when the toolbar code is "Z" or empty, cancels back to its
                ' initial state.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    ' FnPageInitFuncs returns "-1" on success. Any other value shows a message
                    ' with IsFromPostBack set, so acknowledging it in btnHdnErrMsg_ServerClick
                    ' goes up a level.
                    strretval = FnPageInitFuncs()
                    If Not strretval = "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar code is put in front of the hidden value with a "#"
                        ' between them. For example, "A" and "X" become "A#X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    End If
                    ' The task group in effect after a successful first load is kept as
                    ' DefaultOMTask.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' On a postback, the schema and caption come from ViewState. The collection and
                ' dataset are restored from storage before any event handler runs.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' The collection and dataset are written back on every path that reaches this point.
            ' The early Exit Sub paths above skip this step.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' The message is built from Err.Number and Err.Description in the user's language. The
            ' user is then redirected to the shared error page.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' In the ASP.NET lifecycle this runs after Page_Load. The flag set by the rights check
    ''' therefore stops every server click handler from running for a refused request.
    ''' </summary>
    Protected Overrides Sub RaisePostBackEvent(ByVal sourceControl As IPostBackEventHandler, ByVal eventArgument As String)
        If Not blnMnuRefused Then MyBase.RaisePostBackEvent(sourceControl, eventArgument)
    End Sub

#Region "Procedure : Page_PreRender"
    'Function/Procedure : Page_PreRender
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim str As String
        Dim PageHdnVal As String
        Try
            ' The second part of the hidden query-string value is this page's prefix for its
            ' session keys.
            PageHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' These keys were read during the first load, for example the parent's toolbar action.
            ' Removing them stops a later fresh load of this page from replaying the same action.
            If Not IsPostBack Then
                If Not Session(PageHdnVal & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(PageHdnVal & "PrntTlBarAXN")
                End If
                If Not Session(PageHdnVal & "CALLED") Is Nothing Then
                    Session.Remove(PageHdnVal & "CALLED")
                End If
            End If

            ' The task runs here unless a script under the "ExecuteTask" key was already
            ' registered during this request, so the same task script is not registered twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            ' The task group kept in ViewState is registered again on each render, including
            ' postbacks that did not change it.
            If Not ViewState("OMTaskGroup") = Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            ' fnOnProcessEnd is registered as a startup script on every render that reaches this
            ' point, first loads and postbacks alike.
            str = "<script language=JavaScript>"
            str = str & "fnOnProcessEnd();<"
            str = str & "/script>"
            RegisterStartupScript("OnProcessEnd", str)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : btnToolHidden_ServerClick"
    'Function/Procedure : btnToolHidden_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar code posted in ToolTxt is trimmed before being passed on as a non-replay
            ' action.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : btnHidden_ServerClick"
    'Function/Procedure : btnHidden_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim retval As Object
        Dim getScript As String
        Try
            ' The attribute is added to the button's rendered markup, so the client calls
            ' fnOnProcessStart on the button's later clicks.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' A return of "-1" means the event's functions succeeded. Any other value shows a
            ' message and stops.
            retval = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not retval = "-1" Then
                ' The flag is read back and split on "#" in btnHdnErrMsg_ServerClick.
                ' "True#btnHidden" gives "True" and moves focus back to this button once the
                ' message is answered.
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' Any script in the evOMSplValue column is registered to run on the client after a
                ' successful event.
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    getScript = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", getScript)
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : btnGHUHidden_ServerClick"
    'Function/Procedure : btnGHUHidden_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An answer of "1" resets the toolbar code and the previous code to "Z" before going
            ' back to the previous toolbar action. Any other answer runs the posted toolbar code.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : BtnParent_ServerClick"
    'Function/Procedure : BtnParent_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' BtnTriggered tells the parent page's next first load to replay its stored toolbar
            ' action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : BtnClose_ServerClick"
    'Function/Procedure : BtnClose_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' All close handling, including navigation, is done by ProcBtnClose.
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : btnGetIt_ServerClick"
    'Function/Procedure : btnGetIt_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' The shared retrieval is run through FnGetIt.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : btnHdnErrMsg_ServerClick"
    'Function/Procedure : btnHdnErrMsg_ServerClick
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnShowPopUp As Boolean
        Dim strMsgAnswer As String
        Dim Values() As String
        Try
            blnShowPopUp = False
            strMsgAnswer = HdnErrMsgvalue.Value
            ' A "Y" answer to a message containing a BRExceptions entry sets the override flag. It
            ' then runs the action kept in PreTBAction again as a replay and clears the answer.
            If strMsgAnswer = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack is set in Page_Load. On a child page, BtnUp makes the
                ' parent's load replay its toolbar action. This page's stored entities and
                ' dataset are cleared so the next load starts fresh.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim PageHdnVal As String
                    PageHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(PageHdnVal & "EntColl") = Nothing
                    Session(PageHdnVal & "Dsflds") = Nothing
                    Exit Sub
                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    ' The stored flag is split on "#". "True" keeps one part, and "True#btnHidden"
                    ' keeps "True" and moves focus to the control named by the second part.
                    Values = ViewState("IsFromEvent").Split("#")
                    Select Case Values.Length
                        Case Is = 0
                            ViewState("IsFromEvent") = "False"
                        Case Is = 1
                            ViewState("IsFromEvent") = Values(0)
                            'This variable is set for maintaining the foucus in the field which is given focus at runtime
                        Case Is = 2
                            ViewState("IsFromEvent") = Values(0)
                            SetFocus(Values(1))
                    End Select
                End If
                ' When the message came from an event, the flag is only reset above and the
                ' toolbar state is left unchanged.
                If Not ViewState("IsFromEvent") = "True" Then
                    ' For toolbar code "C" with a Process message, an "N" answer cancels the
                    ' record. With a child page and any other answer, the current tag is kept and
                    ' the previous action is set to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strMsgAnswer = "N" Then
                                blnShowPopUp = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If

                    FnRetriveFromDs()
                    If blnShowPopUp Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    Else
                        ' When the screen type and the previous action are both "V", the page is
                        ' moved to "Z" and that action runs as a replay.
                        If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If
                    End If
                    ' Whatever branch ran, the operation tag and ToolTxt are set to the previous
                    ' action and the record is marked modified before the toolbar is restored.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' A message raised by an event only resets the flag, so the toolbar and
                    ' dataset stay as they were.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure : Page_Unload"
    'Function/Procedure : Page_Unload
    'Input Params       : sender as object, e AS System.EventArgs
    'Out Params         : none
    'Called from        : Automatic - Runtime
    '***************************************************************************
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Each page-level reference is set to Nothing once the response is done, so no objects
            ' are held after the request.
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

    'common address functionality
    Private Sub ADDADDRESS_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ADDADDRESS.ServerClick
        Dim str As String
        Try

            ' The address value is passed through FnChangeAttrib before the client script reads it
            ' into the dialog arguments.
            HDNCusAdd.Value = FnChangeAttrib(HDNCusAdd.Value)
            ' For toolbar codes "V", "U" and "H", the read flag is set to "Y" and passed to the
            ' dialog as strtag.
            If ToolTxt.Value = "V" Or ToolTxt.Value = "U" Or ToolTxt.Value = "H" Then
                HDNHdnRead.Value = "Y"
            End If

            ' The modal address dialog gets the read flag and the address string. Its returned str
            ' goes back into HDNCusAdd, and focus returns to the address button.
            str = "<script language='javascript'>var objAdd=new Object(); var argobject=new Object();argobject.strtag=document.getElementById('HDNHdnRead').value; argobject.str=document.getElementById('HDNCusAdd').value; objAdd=window.showModalDialog('/Includes/UL_Address.aspx',argobject, 'dialogHeight: 270px; dialogWidth: 600px;edge: Sunken;directories=no;center: Yes;help: no;scrollbars=no; resizable: No; status: no;toolbar=no;menubar=no;location=no; modal=yes;titlebar=no;');document.getElementById('HDNCusAdd').value=objAdd.str;document.getElementById('ADDADDRESS').focus();</" & "script>"
            RegisterStartupScript("Address", str)

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub ADDNomineeAdd_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ADDNomineeAdd.ServerClick
        Dim str As String
        Try

            ' Works the same way as the customer address, but uses the nominee's hidden fields and
            ' returns focus to the nominee button.
            HDNNomAdd.Value = FnChangeAttrib(HDNNomAdd.Value)
            If ToolTxt.Value = "V" Or ToolTxt.Value = "U" Or ToolTxt.Value = "H" Then
                HDNNomRead.Value = "Y"
            End If

            ' This script is registered under the same "Address" key as the customer dialog. Each
            ' click registers only its own dialog for that request.
            str = "<script language='javascript'>var objAdd=new Object(); var argobject=new Object();argobject.strtag=document.getElementById('HDNNomRead').value; argobject.str=document.getElementById('HDNNomAdd').value; objAdd=window.showModalDialog('/Includes/UL_Address.aspx',argobject, 'dialogHeight: 270px; dialogWidth: 600px;edge: Sunken;directories=no;center: Yes;help: no;scrollbars=no; resizable: No; status: no;toolbar=no;menubar=no;location=no; modal=yes;titlebar=no;');document.getElementById('HDNNomAdd').value=objAdd.str;document.getElementById('ADDNomineeAdd').focus();</" & "script>"
            RegisterStartupScript("Address", str)

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
