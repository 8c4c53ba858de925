' Runs the life cycle and button events of an ASP.NET Web Forms data-entry screen. Page_Load first
' starts a client-side session-expiry timer, sends users without a login to the login page and
' checks menu rights; a refused request sets a flag that makes RaisePostBackEvent skip every
' button handler. On the first request, Load builds the screen's dataset, caption XML and schema,
' replays any toolbar action handed over through session keys, and runs the page-init functions.
' On a postback, it restores the caption and schema from view state and the working data from
' storage and session. Unless Load exits early, it writes the entity columns and dataset back
' before the handlers and PreRender run.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Threading
Imports Microsoft
Imports System.Xml
Imports System.Web
Imports System.Math
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.web.mail
Imports System.EventArgs
Imports System.Security.Permissions
Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports TTDateWeb
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.HttpApplication
Imports System.Web.HttpApplicationState
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.Page
Imports TTText
Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page
    ' Set when the menu rights refuse this request, so that no event handler runs for it.
    Private blnMnuRefused As Boolean

    ''' <summary>
    ''' InitializeComponent runs in Init, so the control wiring exists before Load reads the hidden
    ''' fields.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Err holds the number and description of the caught exception. The message is parked
            ' in session for the shared error page to show after the redirect.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim StrScript As String
            ' Session.Timeout is in minutes, and setTimeout wants milliseconds: a 20-minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000. The timer is registered again on every
            ' render, so it counts from the last response.
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrScript)
            ' A missing user id also compares equal to "" here. Load stops here, and the move to
            ' the login page happens in the browser through the registered FnLinkUp call.
            If (Session("evUsrId") = "") Then
                Dim StrUnauthScript As String
                StrUnauthScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrUnauthScript)
                Exit Sub
            End If

            ' The child-page check and the screen sessions are set up once per first request.
            ' Postbacks take IsChildPage back from view state instead of checking it again.
            If IsPostBack = False Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If

            ' The session id is used as UNQID, the request key passed to both the rights check and
            ' the audit call.
            Session("UNQID") = Session.SessionID
            Dim arrRoles As String()
            ' The check gets the screen value that FnRetPageHdnVal returns for index 1, plus a
            ' timestamp made of the date in Global_asax.DateFormat, two spaces and the time of
            ' day.
            arrRoles = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & (System.DateTime.Now.TimeOfDay.ToString), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any first element other than "-1" means the rights check did not pass, and the
            ' second element holds the message. The first such request shows the message page and
            ' sets the flag; a later request with the flag set goes up a page instead. No event
            ' handler runs for a refused request.
            If Not arrRoles(0) = "-1" Then
                blnMnuRefused = True
                If (Me.ViewState("IsFromPostBack") = "True") Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrRoles(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' evScrType is a one-shot session value. It moves into view state and HdnScrType and
            ' is then cleared, so a later screen does not pick it up again.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If IsPostBack = False Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' An evOprtnTag that starts with "V" selects view mode. In view mode the dataset
                ' is taken from session rather than built fresh.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()

                End If

                ' The caption XML is loaded into an XmlDocument so ProcAsgnValToCaptn can change
                ' it, then serialized back through InnerXml. Malformed XML makes LoadXml throw,
                ' which ends in the error page.
                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                Dim objXmlDoc As System.Xml.XmlDocument
                objXmlDoc = New XmlDocument
                objXmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objXmlDoc)
                StrXmlCaption = objXmlDoc.InnerXml
                ' The caption and schema are kept in view state so that postbacks restore them
                ' directly instead of rebuilding them.
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption

                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(System.DateTime.Now.Date, Global_asax.DateFormat), "PageLoad")
                Dim strstartdate As String
                strstartdate = Format(TTDInsStDt.Text, Global_asax.DateFormat)

                ' The two combos are filled only on the first request and keep their items across
                ' postbacks.
                FnFillcombo(CBOPremFreq, "premium")
                FnFillcombo(CBOTitle, "Title")
                ' With AutoPostBack on, a change in TXTCusID or TXTNominID posts the form back at
                ' once instead of waiting for a button.
                TXTCusID.AutoPostBack = True
                TXTNominID.AutoPostBack = True
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' A toolbar action handed over by the view page (<screen>CALLED) is replayed here
                ' the way a parent's toolbar action (<screen>PrntTlBarAXN) is, but the screen keeps
                ' what the action loaded or cleared.
                Dim strCalled As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                ' For example, a handed-over value of "A" becomes the screen's PrntTlBarAXN, and
                ' BtnTriggered is set to "BtnParent", so the branch below replays it.
                If Session("BtnTriggered") Is Nothing And Len(strCalled) = 1 Then
                    Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = strCalled
                    Session("BtnTriggered") = "BtnParent"
                End If

                ' BtnTriggered is removed before it is acted on, so each trigger is consumed by
                ' exactly one load.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim strValueAXN As String
                        strValueAXN = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' When no action is stored, Load ends here, and the entity columns and
                        ' dataset are not written back at the end.
                        If strValueAXN = "" Then Exit Sub
                        ' The action is written into evOprtnTag, and the columns and dataset are
                        ' reloaded so FnExecuteTask sees the new operation.
                        FnChangeColValues("evOprtnTag", strValueAXN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The screen-scoped dataset is placed under the shared "Dsflds" key while
                        ' the toolbar action runs. It is then loaded into dsFlds (unless the action
                        ' was handed over) and the shared key is removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")

                        FnToolbarActions(ToolTxt.Value, True)
                        If Len(strCalled) <> 1 Then dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")

                        FnRetriveFromDs()

                    End If
                End If

                ' Outside view mode, a child page shows BtnParent and rebuilds its dataset from
                ' session values. A top-level page shows BtnClose and cancels any pending edit
                ' when the toolbar value is "Z" or empty.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim strRtnVal As Object
                    ' "-1" means the init functions succeeded. Any other result shows the message
                    ' page for the first letter of evOprtnTag and stops Load.
                    strRtnVal = FnPageInitFuncs()
                    If Not strRtnVal = "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar value is prefixed with "#": for ToolTxt "A" and a
                        ' field value "X", the field becomes "A#X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                        Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                    End If
                End If
            Else
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' These writes keep storage and session current for the event handler and PreRender
            ' that follow Load.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' ASP.NET calls this after Load, for the control that posted back only, so the flag set during
    ''' Load already decides whether its ServerClick handler runs.
    ''' </summary>
    Protected Overrides Sub RaisePostBackEvent(ByVal sourceControl As IPostBackEventHandler, ByVal eventArgument As String)
        If Not blnMnuRefused Then MyBase.RaisePostBackEvent(sourceControl, eventArgument)
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            Dim strTrigCall1 As String
            Dim QrystrScrID As String
            QrystrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On a first render, the handover keys that Load has already used are removed, so the
            ' action is not replayed by a later load.
            If IsPostBack = False Then
                If Not Session(QrystrScrID + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(QrystrScrID + "PrntTlBarAXN")
                End If
                If Not Session(QrystrScrID + "CALLED") Is Nothing Then
                    Session.Remove(QrystrScrID + "CALLED")
                End If

            End If
            ' The "ExecuteTask" key guards against registering the task script twice when an
            ' earlier step in this request already did so.
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                FnExecuteTask(True)
            End If


            ' The task group in view state is registered again on every render, including
            ' postbacks.
            If Not Me.ViewState("OMTaskGroup") = Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If

            strTrigCall1 = "<script language=JavaScript>"
            strTrigCall1 += "fnOnProcessEnd();<"
            strTrigCall1 += "/script>"
            RegisterStartupScript("OnProcessEnd", strTrigCall1)

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' False marks a user toolbar click, where Load's replay passes True.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            ' The attribute is added to the button's markup for the next render.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim strBtnCall As Object
            strBtnCall = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' On failure, the event is recorded as "True#btnHidden", the message page is shown for
            ' the toolbar value, and the OM task group is taken from dsFlds.
            If Not strBtnCall = "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' evOMSplValue is registered as-is as a startup script, so it must already be
                ' complete script markup.
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    Dim strTrigCall As String
                    strTrigCall = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strTrigCall)
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An HdnErrMsgvalue of "1" resets both the current and the previous toolbar value to
            ' "Z" before going back to the earlier toolbar state.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            ' The trigger is read by the next first-time load, which replays the parent's toolbar
            ' action and then removes the key.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' ProcBtnClose does the close work; this handler only adds the shared error handling.
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' FnGetIt does the lookup. A later load that finds BtnTriggered set to "btnGetIt" runs
            ' FnGetItAction.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


End Class
