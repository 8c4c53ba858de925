Imports System.Xml
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler

Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page
    ' Set when the menu rights refuse this request, so that no event handler runs for it.
    Private blnMnuRefused As Boolean

#Region "Page events"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Each event handler in this file except RaisePostBackEvent catches the same way:
            ' publish the exception, store a message built from it under TTErrMsg, then redirect
            ' to the shared error page, which ends the response.
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The client timer fires FnSessionEnded once the session timeout has passed, converted
            ' from minutes to milliseconds; for example, a 20-minute timeout gives 20 * 60 * 1000
            ' = 1,200,000. It is registered before the login check, so it is present on both
            ' paths.
            RegisterStartupScript("SessionExp", "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>")
            ' With no user id in the session, the page only registers a jump to the login page and
            ' returns. Nothing below runs, and blnMnuRefused stays False.
            If Session("evUsrId") = "" Then
                RegisterStartupScript("Login", "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>")
                Exit Sub
            End If
            ' IsChildPage is an instance field that starts False on every request. On the first
            ' request it comes from the query string; on postbacks it comes back from ViewState.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = ViewState("IsChildPage")
            End If
            Session("UNQID") = Session.SessionID
            ' The menu check takes the menu id, the date and time as text, and the session's
            ' branch and job role. It returns an array whose first element is the status and whose
            ' second is the refusal message.
            Dim CrtStatus() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any status other than "-1" is a refusal. blnMnuRefused then stops RaisePostBackEvent
            ' from running the clicked control's handler.
            If CrtStatus(0) <> "-1" Then
                blnMnuRefused = True
                ' The first refusal shows the message page and records IsFromPostBack. A request
                ' that finds IsFromPostBack already True calls ProcBtnUp instead of showing the
                ' message again.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = CrtStatus(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If
            ' A screen type passed in the session is consumed once. It is copied to ViewState and
            ' the hidden field, then cleared so a later page does not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' These run before FnRtnColValue is first read below.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                ' Both navigation buttons start hidden. The non-view branch further down shows
                ' BtnParent for a child page or BtnClose otherwise.
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False
                ' A record opened in view mode (V) comes with its dataset in the session.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ' The caption XML and the dataset schema are built only on the first request. They
                ' are kept in objOMan and ViewState, and postbacks restore them from ViewState
                ' instead of rebuilding them.
                ProcAsgnEntValues()
                Dim objDocument As New XmlDocument
                objDocument.LoadXml(FnXMLforCaption())
                ProcAsgnValToCaptn(objDocument)
                StrXmlCaption = objDocument.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' One audit row of type Screen / PageLoad is written per first request, using the
                ' menu id and the current date.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()
                ' A toolbar action handed over from view mode (<screen>CALLED) is replayed the way a
                ' parent's toolbar action (<screen>PrntTlBarAXN) is, keeping what the action loaded.
                Dim strCalled As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                ' A CALLED value is replayed only when it is a single character and no button
                ' hand-over is already waiting. It is then treated as a BtnParent hand-over
                ' carrying that action.
                If Session("BtnTriggered") Is Nothing And Len(strCalled) = 1 Then
                    Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = strCalled
                    Session("BtnTriggered") = "BtnParent"
                End If
                ' BtnTriggered is removed before the replay runs, so a later first request cannot
                ' act on it again.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim OPRTN As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' With no stored parent action, the method returns here, which also skips
                        ' the writes back to storage and session at the end.
                        If OPRTN = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", OPRTN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The copy saved under the screen code is placed under the shared Dsflds
                        ' key. The toolbar action then runs in replay mode (True).
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = OPRTN
                        FnToolbarActions(ToolTxt.Value, True)
                        ' For a parent replay, the data saved before the action replaces what the
                        ' action loaded. For a CALLED replay, the loaded data stays. The page is
                        ' then refilled from the resulting dataset.
                        If Len(strCalled) <> 1 Then dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If
                ' Outside view mode, a child page takes its action from the parent. A top-level
                ' page with no action, or with "Z", is put through ProcCancelAction.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    ' Any code other than "-1" from the business object's page initialisation
                    ' shows the message page for the current mode letter and stops the load.
                    If FnPageInitFuncs() <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The current action is prefixed with "#". For example, action "A" and an
                    ' existing value "X" give "A#X", and FnRecModifyStatus compares the part
                    ' before the first "#".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' On postbacks, the caption and schema kept at first load are handed back to
                ' objOMan before the stored values are reloaded.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Only paths that reach this point write the entity values and the dataset back. The
            ' login, refusal and early-exit paths do not.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Protected Overrides Sub RaisePostBackEvent(ByVal sourceControl As IPostBackEventHandler, ByVal eventArgument As String)
        ' Page_Load runs before postback events, so blnMnuRefused is already set when this decides
        ' whether the clicked control's handler runs.
        If Not blnMnuRefused Then MyBase.RaisePostBackEvent(sourceControl, eventArgument)
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            ' The hand-over keys are prefixed with the screen code, the second field of
            ' HdnPageQryStrVal.
            Dim key As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' Page_Load has already read these keys on a first request. Removing them keeps a
                ' later fresh load of the screen from replaying them.
                Session.Remove(key & "PrntTlBarAXN")
                Session.Remove(key & "CALLED")
            End If
            ' If no task script was registered during this request, the current evTaskName tasks
            ' are registered under the DefaultExecuteTask key.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            ' Startup scripts do not survive a postback. The task-group script kept in ViewState
            ' is therefore registered again on every render.
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            RegisterStartupScript("OnProcessEnd", "<script language=JavaScript>fnOnProcessEnd();</script>")
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Buttons"
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Page_Load's replays call FnToolbarActions with True; a click here passes False.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' The value "1" in the error flag resets both toolbar fields to "Z" and steps back to
            ' the previous action, instead of running the GHU action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' BtnTriggered is read by Page_Load on a later first request, which replays the stored
            ' parent action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Screen sessions"
    Private Function FnInitScrSessions()
        Dim strTemp As String = HdnPageQryStrVal.Value
        ' The hidden value is rebuilt as "MID|SCR|MPT|ACR". Each part comes from the query string,
        ' or from the same part of the previous value when the parameter is missing or empty,
        ' since a missing parameter compares equal to "".
        HdnPageQryStrVal.Value = If(Request.QueryString("MID") <> "", Request.QueryString("MID"), FnRetPageHdnVal(strTemp, 1)) & "|"
        HdnPageQryStrVal.Value += If(Request.QueryString("SCR") <> "", Request.QueryString("SCR"), FnRetPageHdnVal(strTemp, 2)) & "|"
        HdnPageQryStrVal.Value += If(Request.QueryString("MPT") <> "", Request.QueryString("MPT"), FnRetPageHdnVal(strTemp, 3)) & "|"
        HdnPageQryStrVal.Value += If(Request.QueryString("ACR") <> "", Request.QueryString("ACR"), FnRetPageHdnVal(strTemp, 4))
        ' HdnStrTag changes only when the fourth part is non-empty.
        If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
    End Function

    Private Function FnVerifyChildPage()
        ' CHILD=YES makes a child page. A missing parameter, NO or any other value leaves
        ' IsChildPage False, its starting value on each request.
        If Request.QueryString("CHILD") Is Nothing Then
            IsChildPage = False
        ElseIf Request.QueryString("CHILD") = "YES" Then
            IsChildPage = True
        ElseIf Request.QueryString("CHILD") = "NO" Then
            IsChildPage = False
        End If
        ViewState("IsChildPage") = IsChildPage
    End Function

    Private Function FnGetItAction()
        Dim strScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
        ' Both hand-over keys must exist. The stored action becomes the operation tag before the
        ' CALLED value is parsed.
        If Not Session(strScr & "PrntTlBarAXN") Is Nothing And Not Session(strScr & "CALLED") Is Nothing Then
            FnChangeColValues("evOprtnTag", Session(strScr & "PrntTlBarAXN"), False)
            ProcRetKeyFldValFrmSes(Session(strScr & "CALLED"))
        End If
    End Function

    ''' <summary>GetIt's CALLED value: acronym, screen type, mode, then the keys branch, product and account.</summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' Parts 3 to 5 fill the key fields only when present. For example, four parts with the
        ' mode "C" and the branch "01" set TXTBrID to "01", leave product and account untouched,
        ' set ToolTxt to "C" and run the toolbar action "M".
        Dim strPrsKeyValues() As String = Split(KeyWords, StrSeperator)
        If strPrsKeyValues.Length > 3 Then TXTBrID.Text = strPrsKeyValues(3)
        If strPrsKeyValues.Length > 4 Then TXTPrdID.Text = strPrsKeyValues(4)
        If strPrsKeyValues.Length > 5 Then TXTAcctID.Text = strPrsKeyValues(5)
        If strPrsKeyValues.Length > 2 Then
            Select Case strPrsKeyValues(2)
                Case "C"
                    ToolTxt.Value = "C"
                    FnToolbarActions("M", True)
                Case ""
                    ToolTxt.Value = "Z"
                    FnToolbarActions("Z", True)
                Case Else
                    ToolTxt.Value = strPrsKeyValues(2)
                    FnToolbarActions(ToolTxt.Value, True)
            End Select
        Else
            ' With fewer than three parts, there is no mode, so ToolTxt becomes "Z" and no toolbar
            ' action runs.
            ToolTxt.Value = "Z"
        End If
    End Function

    Public Function FnRetSessionVar()
        ' A view-type screen always takes "V"; any other type takes the parent's action from the
        ' session. The result also becomes the operation tag before the controls are copied into
        ' the dataset.
        ToolTxt.Value = If(StrScrType = "V", "V", Session("ParentPgAction"))
        FnChangeColValues("evOprtnTag", ToolTxt.Value)
        FnAssignToDataset()
    End Function

    Private Function FnAssgnSessValFrmOM()
        If FnRtnColValue("evOMSessionValue") = "" Then Exit Function
        ' evOMSessionValue holds comma-separated name|value pairs. For example, "A|1,B|2" sets
        ' Session("A") to "1" and Session("B") to "2", and a pair with an empty name is skipped.
        For Each StrPair As String In Split(FnRtnColValue("evOMSessionValue"), ",")
            Dim StrSplitChar() As String = Split(StrPair, "|")
            If StrSplitChar(0) <> "" Then Session(StrSplitChar(0)) = StrSplitChar(1)
        Next
    End Function

    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        If Not IsFrmErrMsg Then
            ' On a normal call, a pending toolbar change whose action differs from ToolTxt is
            ' moved into ViewState and cleared from the hidden field. For example, "A#X" with
            ' ToolTxt "M" is moved.
            If HdnDynTlBrChange.Value <> "" AndAlso Split(HdnDynTlBrChange.Value, "#")(0) <> ToolTxt.Value Then
                ViewState("DynTlBar") = HdnDynTlBrChange.Value
                HdnDynTlBrChange.Value = ""
            End If
        ElseIf ViewState("DynTlBar") <> "" AndAlso Split(ViewState("DynTlBar"), "#")(0) = ToolTxt.Value Then
            HdnDynTlBrChange.Value = ViewState("DynTlBar")
            ViewState("DynTlBar") = ""
        End If
    End Function
#End Region

#Region "Helpers"
    Private Function FnRtnBlnValue(ByVal Ctrl As CheckBox) As String
        Return If(Ctrl.Checked, "Y", "N")
    End Function

    Private Function FnSetBlnValue(ByVal Ctrl As CheckBox, ByVal CtrlValue As String)
        ' Only an exact "Y" checks the box; "y", "N", empty or any other value clears it.
        Ctrl.Checked = (CtrlValue = "Y")
    End Function

    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        ' The type name is compared trimmed and without case, so " string " counts as a string
        ' type. A null then becomes "" for a string type and 0 for any other type.
        If IsDBNull(strValue) Then strValue = If(UCase(Trim(StrType)) = "STRING", "", 0)
        ' All CR and LF characters are removed before trimming. For example, " a" & vbCrLf & "b "
        ' becomes "ab", and a null numeric value comes back as "0".
        strValue = Replace(Replace(Replace(strValue, ControlChars.CrLf, ""), ControlChars.Cr, ""), ControlChars.Lf, "")
        Return Trim(strValue)
    End Function

    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim StrRtnJScript As String = ""
        ' The dataset must hold a TBLOMTASK table. Rows with a blank CTLID produce nothing.
        For Each CtlRow As DataRow In dsFlds.Tables("TBLOMTASK").Rows
            Dim strCtlName As String = FnChkDBNull(CtlRow("CTLID"), "String")
            If strCtlName = "" Then Continue For
            ' Each row becomes one lower-cased client call. For example, CTLID "TXTBrID" with
            ' ENABLE "N" and the other columns empty gives
            ' FnTaskGroupsProp('TXTBrID','n','','','','').
            StrRtnJScript &= "FnTaskGroupsProp('" & strCtlName & "','" & LCase(FnChkDBNull(CtlRow("ENABLE"), "String")) & "','" & LCase(FnChkDBNull(CtlRow("VISIBLE"), "String")) &
                "','" & LCase(FnChkDBNull(CtlRow("READONLY"), "String")) & "','" & LCase(FnChkDBNull(CtlRow("ROWHIDE"), "String")) & "','" & LCase(FnChkDBNull(CtlRow("CLEARCTL"), "String")) & "')" & vbNewLine
            ' When several rows name a focus control, the last one wins.
            If FnChkDBNull(CtlRow("FOCUSTOCTRL"), "String") <> "" Then ViewState("FocusToCtrl") = FnChkDBNull(CtlRow("FOCUSTOCTRL"), "String")
        Next
        Return StrRtnJScript
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim StrJScriptFndType As String = FnOMTaskGroupsProp(dsFlds)
        ' An empty script leaves any earlier OMTaskGroup in ViewState as it was.
        If StrJScriptFndType = "" Then Exit Function
        ViewState("OMTaskGroup") = StrJScriptFndType
        ' The script is kept in ViewState so Page_PreRender can register it again on later
        ' renders. The second argument tells ProcRegStartOMTask whether an OMTask script is
        ' already registered.
        ProcRegStartOMTask(StrJScriptFndType, IsStartupScriptRegistered("OMTask"))
        If ViewState("FocusToCtrl") <> Nothing Then SetFocus(CStr(ViewState("FocusToCtrl")))
    End Function

    ''' <summary>The caption from the resource table where it has one, else the default; the caption XML takes it too.</summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        ' A missing or empty resource value keeps the default caption and leaves the XML
        ' unchanged.
        If ResValue = Nothing Then Return strCaptn
        ' The control name is placed inside the XPath literal as it is. If no Table matches it,
        ' the default caption is returned.
        Dim xNode As XmlNode = xmlDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlCaption")
        If xNode Is Nothing Then Return strCaptn
        xNode.InnerText = ResValue
        Return ResValue
    End Function
#End Region

#Region "DB Operations"
    ''' <summary>Sends the entry to the business object's operation and takes its reply back; the reply's code.</summary>
    Private Function FnCallOM(ByVal FnOperation As Func(Of String, Boolean, String())) As String
        ' The page values are copied into the dataset first, and the timestamp is added next, so
        ' the XML sent holds the current screen.
        FnAssignToDataset()
        FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
        ' The reply's second element is parsed back into the entity values, the dataset and
        ' StrRtnErrMsg before FnExecuteTask reads evTaskName from them.
        Dim StrFuncRtnValue() As String = FnOperation(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
        objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
        FnExecuteTask()
        Return StrFuncRtnValue(0)
    End Function

    Public Function FnSaveValues()
        Return FnCallOM(AddressOf objOMan.FnSetToDB)
    End Function

    Public Function FnRetValues() As String
        ' This and the draft, history and unauthorised fetches pass the same operation, so here
        ' they differ only in name.
        Return FnCallOM(AddressOf objOMan.FnFetchFrmDB)
    End Function

    Public Function FnDeleteValues() As String
        Return FnCallOM(AddressOf objOMan.FnDeleteFrmDB)
    End Function

    Public Function FnGetDraftValues() As String
        Return FnCallOM(AddressOf objOMan.FnFetchFrmDB)
    End Function

    Public Function FnGetHistoryValues() As String
        Return FnCallOM(AddressOf objOMan.FnFetchFrmDB)
    End Function

    Public Function FnGetUnauthorised() As String
        Return FnCallOM(AddressOf objOMan.FnFetchFrmDB)
    End Function
#End Region

End Class
