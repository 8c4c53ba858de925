Imports System.Collections
Imports TTDateWeb
Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

    '--Auth
    '--Auth
    '-- Variables used in Generic Procedure

    '****************************************************************************************************************
    'Purpose                                      :  Various Entity variables are organized here
    '****************************************************************************************************************
    Private Sub procInitEntVar()
        'Various Entity variables are organized here
        Try
            '-- Initialize the Collection Array
            ReDim ColnEntVar(23)
            '** Purpose         :evUsrId
            ColnEntVar(0) = New Collection
            ' ReDim with upper bound 23 gives 24 slots, 0 through 23, and replaces any array
            ' ColnEntVar held before. Each slot holds a Collection with two items under the keys
            ' "INNERTEXT" (the value) and "NAME" (the variable's name). Collection keys compare
            ' without regard to case, and adding the same key twice in one slot throws. Session
            ' values are read once here, so a later assignment to the session entry is not seen
            ' until procInitEntVar runs again.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)
            '** Purpose         :evJobRole
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)
            '** Purpose         :evLogDt
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)
            '** Purpose         :evLogTime
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)
            '** Purpose         :evMnuId
            ColnEntVar(4) = New Collection
            ' This reads position 1 of the pipe-separated HdnPageQryStrVal. ProcBtnUp builds that
            ' field as MId|ScrId|MenuPath|AccessRights, so positions 1, 2 and 4 used in this
            ' procedure give the current page's menu id, screen id and access rights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)
            '** Purpose         :evScrId
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)
            '** Purpose         :evOprtnTag
            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as the fixed literal "Z" for every user and screen. It does not
            ' come from session or the hidden field.
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)
            '** Purpose         :evRecStatus
            ColnEntVar(7) = New Collection
            ' evRecStatus and evTaskName start as empty strings, and procInitEntVar gives them no
            ' other value.
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)
            '** Purpose         :evTaskName
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)
            '** Purpose         :evBrId
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)
            '** Purpose         :evBrName
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)
            '** Purpose         :evBusnsDt
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)
            '** Purpose         :evBrCyId
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)
            '** Purpose         :evBrDefLangId
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)
            '** Purpose         :evAccessRights
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value(), 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)

            '** Purpose         :evDateTime
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)
            '** Purpose         :evUsrBrwLang
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)

            '** Purpose         :evGenUniqueID
            ColnEntVar(17) = New Collection
            ' The ASP.NET session identifier fills this slot. Every request in the same browser
            ' session therefore gets the same evGenUniqueID, and different sessions get different
            ' ones.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)

            '** Purpose   : Special Value for OM Master interaction one required
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)
            ' The Collection for slot 19 is created before its purpose comment. Within each slot
            ' the only required order is New before the two Add calls.
            ColnEntVar(19) = New Collection
            '** Purpose   : Special Value for OM Master interaction two required
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)
            '** Purpose         :evCmpName
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)
            ColnEntVar(21) = New Collection
            '** Purpose   : Record modified status
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)
            ColnEntVar(22) = New Collection
            '** Purpose   : Modified by
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)
            ColnEntVar(23) = New Collection
            '** Purpose   : Modified date
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)
        Catch ex As Exception
            ' Throw with no operand rethrows the caught exception with its stack trace, so a
            ' failure surfaces in the caller's handler. Slots after the failing one stay Nothing,
            ' as ReDim left them.
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'PreCond                                      :  Check for hit Command 
    'PostCond                                     :  Finding Whether the mouse on the Top Link is Pressed
    'Purpose                                      :  Pressing MenuList button calls to menu page
    '****************************************************************************************************************

    Private Sub ProcBtnUp()
        Dim dsTmp As DataSet
        Dim strLnk, strNxtLnk As String
        Dim strMnuType As String
        Dim strLinkScr As String
        Try
            dsTmp = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs from call to call. The menu id, user and job role follow it.
            dsTmp = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1), Session("evUsrId"), Session("evJobRole"))
            ' Only the first row of the first returned table is used. With no table or no row,
            ' nothing is registered and the page simply re-renders.
            If dsTmp.Tables.Count > 0 AndAlso dsTmp.Tables(0).Rows.Count > 0 Then
                Dim dtrMenuPageInfo As DataRow = dsTmp.Tables(0).Rows(0)
                Dim PageQryStr As String = HdnPageQryStrVal.Value
                ' The hidden field is overwritten with the target row's values in the same
                ' MId|ScrId|MenuPath|AccessRights order, so FnRetPageHdnVal can pick them by
                ' position when the link is built. The page's own value was saved in PageQryStr
                ' just above.
                HdnPageQryStrVal.Value = FnChkDBNull(dtrMenuPageInfo("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("AccessRights"), "String")
                strLnk = FnChkDBNull(dtrMenuPageInfo("link"), "String")
                strMnuType = FnChkDBNull(dtrMenuPageInfo("MnuType"), "String")
                ' For menu type "M" the stored link is used unchanged. Any other type, including
                ' an empty one, gets the four parts appended as ACR, MID, SCR and MPT. For
                ' example, MId 12, ScrId S1, MenuPath A>B, AccessRights RW and link x.aspx give
                ' x.aspx?ACR=RW&MID=12&SCR=S1&MPT=A>B.
                If strMnuType = "M" Then
                    strNxtLnk = strLnk
                Else
                    strNxtLnk = strLnk & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 3)
                End If
                ' Restoring the saved value puts this page's own menu, screen, path and access
                ' parts back for later postbacks. The target's values were needed only to build
                ' the link.
                HdnPageQryStrVal.Value = PageQryStr
                dtrMenuPageInfo = Nothing
                ' The link is placed inside single quotes as the argument of the client function
                ' FnLinkUp. The navigation therefore happens in the browser once this response is
                ' rendered, not through a server redirect.
                strLinkScr = "<SCRIPT language='javascript'>" & "FnLinkUp" & "('" & strNxtLnk & "')</SCRIPT>"
                ' The registration is keyed "UpMenu". A second registration with the same key in
                ' one request is ignored.
                RegisterStartupScript("UpMenu", strLinkScr)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The steps match ProcBtnUp, except that the menu row comes from FnGetTopMenuDetl and the
    ''' script key is "CloseMenu". Both procedures end in the same client function FnLinkUp, so a
    ''' change to the link format has to be made in both.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTmp As DataSet
        Dim strLnk, strNxtLnk As String
        Dim strMnuType As String
        Dim strLinkScr As String
        Try
            dsTmp = New DataSet
            dsTmp = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1), Session("evUsrId"), Session("evJobRole"))
            If dsTmp.Tables.Count > 0 AndAlso dsTmp.Tables(0).Rows.Count > 0 Then
                Dim dtrMenuPageInfo As DataRow = dsTmp.Tables(0).Rows(0)
                Dim PageQryStr As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dtrMenuPageInfo("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtrMenuPageInfo("AccessRights"), "String")
                strLnk = FnChkDBNull(dtrMenuPageInfo("link"), "String")
                strMnuType = FnChkDBNull(dtrMenuPageInfo("MnuType"), "String")
                If strMnuType = "M" Then
                    strNxtLnk = strLnk
                Else
                    strNxtLnk = strLnk & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value(), 3)
                End If
                ' As in ProcBtnUp, the page's own hidden value comes back once the target link has
                ' been built from the row's values.
                HdnPageQryStrVal.Value = PageQryStr
                dtrMenuPageInfo = Nothing
                strLinkScr = "<SCRIPT language='javascript'>" & "FnLinkUp" & "('" & strNxtLnk & "')</SCRIPT>"
                ' Because this key differs from "UpMenu", both scripts can be registered in the
                ' same request without one suppressing the other.
                RegisterStartupScript("CloseMenu", strLinkScr)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Purpose                                      :  Storing the Entity Collection of the screen in the Session
    '****************************************************************************************************************
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strVarToStoreColl As String
            ' The session key is the screen id from hidden-field position 2 plus "EntColl"; for
            ' example, screen id SCR01 gives "SCR01EntColl". Each screen thus keeps its own entity
            ' array while sharing one session.
            strVarToStoreColl = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            If Session(strVarToStoreColl + "EntColl") Is Nothing Then
                Session.Add(strVarToStoreColl + "EntColl", ColnEntVar)
            Else
                ' Both branches leave the key referring to the current ColnEntVar. The branch
                ' decides only between Add and assignment through the indexer.
                Session(strVarToStoreColl + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' This uses the same key as AsgnEntColintoStorage. When nothing is stored yet it rebuilds the
    ''' array with procInitEntVar, so after a normal return ColnEntVar is populated either way.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strVarToStoreColl As String
            strVarToStoreColl = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            If Session(strVarToStoreColl + "EntColl") IsNot Nothing Then
                ' Session returns Object, so this assignment converts at run time. A value of
                ' another type stored under this key would fail here with an invalid cast.
                ColnEntVar = Session(strVarToStoreColl + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' dsFlds is stored under the screen id plus "Dsflds", following the same per-screen key scheme
    ''' as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strVarToStoreColl As String
            strVarToStoreColl = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            If Session(strVarToStoreColl + "Dsflds") Is Nothing Then
                Session.Add(strVarToStoreColl + "Dsflds", dsFlds)
            Else
                Session(strVarToStoreColl + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strVarToStoreColl As String
            strVarToStoreColl = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            ' Unlike GetEntColFrmStorage, there is no fallback. When nothing is stored, dsFlds
            ' keeps whatever it held before, possibly Nothing, and callers that read its tables,
            ' such as ProcPrintAction, depend on an earlier store.
            If Session(strVarToStoreColl + "Dsflds") IsNot Nothing Then
                dsFlds = Session(strVarToStoreColl + "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '****************************************************************************************************************
    'PreCond                                      :  Check Session variables updations
    'PostCond                                     :  Refresh the Session variables
    'Arguments Passed                             :  None
    'Arguments Returned                           :  None
    'Purpose                                      :  When the session variables change, the session variables are refreshed
    '****************************************************************************************************************
    Private Sub ProcRefreshSessions()
        Try
            ' The user's browser language wins. The branch default language is used only when
            ' evUsrBrwLang is absent. strlang is also the language handed to the error message
            ' builder in Page_Init.
            If Not (IsNothing(Session("evUsrBrwLang"))) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            ' The business date comes from session. The status-bar date set next is the server's
            ' current date, so the two can differ.
            Me.tdBusDt.InnerText = Session("evBusnsDt")
            Me.sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            ' StrScrType is Nothing when the request has no SCRTYP query parameter.
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnEntValues()
        Try
            ' Positions 1 to 3 of HdnPageQryStrVal supply the menu id, screen id and menu path,
            ' the same parts ProcBtnUp writes in that order.
            Me.HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1)
            Me.HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            Me.tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 3)

            ' The & operator turns a missing session value into an empty string. Bank X and branch
            ' Y show "X-Y", and with neither present the cell shows only "-".
            Me.tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            Me.LBLCmpName.Text = Session("evCmpName")
            Me.tdPrdDesc.InnerText = Session("evPrdDesc")
            ' For example, user u1 with job role R gives "u1[R]".
            Me.sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Purpose                                      :  Save the Values as Draft
    '****************************************************************************************************************
    Private Sub ProcDraftAction()
        Try
            Dim strAction As Object
            '-- Do the Add Operation in the Database Level
            strAction = FnSaveValues()
            ' "-1" marks success. Any other return shows the message page with the trimmed ToolTxt
            ' and False. On "-1" the fields are reloaded, the toolbar change is recorded and
            ' message "F" is shown with True. strAction is Object, so this comparison is
            ' late-bound.
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' The current ToolTxt and a "#" separator go in front of the existing value, so
                ' the newest entry comes first. ToolTxt A with an existing B# gives A#B#.
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ' Both clear flags are set True after a save-type action. The get actions below
                ' set both False instead.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcGetHistoryAction()
        Try
            Dim strAction As Object
            '-- Do the Get Operation in the Database Level
            strAction = FnGetHistoryValues()
            If strAction <> "-1" Then 'sGetError
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcGetDraftAction()
        Try
            Dim strAction As Object
            '-- Do the Get Operation in the Database Level
            strAction = FnGetDraftValues()
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' Draft retrieval is the only get action that passes True as the first argument
                ' here.
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcGetUnauthorised()
        Try
            Dim strAction As Object
            '-- Do the Get Operation in the Database Level
            strAction = FnGetUnauthorised()
            ' Any result other than "-1" ends in the message page, as in the other get actions.
            If strAction <> "-1" Then 'sGetError
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' Of the get actions, only this one passes False twice here and also calls
                ' FnEnableKeyCtls and FnEnableSubKeyCtls with False.
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Arguments Passed                             : None
    'Arguments Returned                           : None
    'Purpose                                      : Approve Action
    '****************************************************************************************************************
    Private Sub ProcApprovalAction()
        Try
            Dim strAction As Object
            '-- Do the Add Operation in the Database Level
            strAction = FnSaveValues()
            ' Approval, rejection, confirmation and draft saving all call FnSaveValues and follow
            ' identical steps. They differ only in the code FnShowMsgPage receives on success:
            ' "AP", "R", "CN" or "F".
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                '-- Refresh the Error Checking Hidden Field
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Arguments Passed                             : None
    'Arguments Returned                           : None
    'Purpose                                      : Reject Action
    '****************************************************************************************************************
    Private Sub ProcRejectAction()
        Try
            Dim strAction As Object
            '-- Do the Add Operation in the Database Level
            strAction = FnSaveValues()
            ' A failed rejection takes the same path as a failed save, with the trimmed ToolTxt
            ' and False.
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                '-- Refresh the Error Checking Hidden Field
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Purpose                                      : Confirm Action
    '****************************************************************************************************************
    Private Sub ProcConfirmAction()
        Try
            Dim strAction As Object
            '-- Do the Add Operation in the Database Level
            strAction = FnSaveValues()
            ' Confirmation clears both field groups after success, as approval and rejection do.
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                '-- Refresh the Error Checking Hidden Field
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcExecuteAction()
        Try
            Dim strAction As Object
            '-- Do the Execute Operation in the Database Level
            strAction = FnExecuteValues()
            ' On success, Execute shows "E". Unlike the save actions, it does not reload the
            ' fields with FnRetriveFromDs and does not touch the toolbar history or the clear
            ' flags.
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                '-- Refresh the Error Checking Hidden Field
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcPrintAction()
        Try
            Dim strAction As Object
            Dim dtrAdditionalVal As DataRow
            '-- Do the Print Operation in the Database Level
            strAction = FnPrintValues()
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                ' dsFlds must hold a TBLCONTROLDEF table with at least one row, and the first
                ' row's URL column goes to ProcGenerateRpt. A missing table yields Nothing and a
                ' null reference, and an empty table an index error; both are rethrown to the
                ' caller.
                dtrAdditionalVal = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(dtrAdditionalVal("URL"))
                dtrAdditionalVal = Nothing
                ' Printing ends by focusing the first control and shows no success message, unlike
                ' the other actions.
                FnFocusToFirstCtl()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    '****************************************************************************************************************
    'Purpose                                      : Delete the Values
    '****************************************************************************************************************
    Private Sub ProcDeleteAction()
        Try
            Dim strAction As Object
            strAction = FnDeleteValues()
            If strAction <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                ' Delete reloads the fields and records the toolbar change like the save actions.
                ' It sets neither ViewState clear flag, so those flags keep whatever an earlier
                ' request stored.
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                '-- Refresh the Error Checking Hidden Field
                HdnErrMsgTxt.Value = "-1"
                ' The delete success message uses code "D" with True. A failed delete shows the
                ' trimmed ToolTxt with False.
                FnShowMsgPage("D", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
