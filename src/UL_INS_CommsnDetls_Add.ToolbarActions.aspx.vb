' Routes a one-letter toolbar action code to this page's handler for that action, first writing a
' screen audit entry unless the caller turns that off. The page's current mode is kept in the
' "evOprtnTag" column, read with FnRtnColValue and written with FnChangeColValues. Its last
' character is saved to ViewState so that Print and Execute can put the mode back after they
' finish. While the page is still in view mode ("V"), most actions are not carried out here.
' Instead the chosen letter is stored in Session, page state is saved, and the browser is sent to
' StrAddPageName with routing values read from HdnPageQryStrVal. Otherwise the action's Proc
' routine runs in place, and page state is saved to storage and Session again at the end.
#Region " Namespace Imports "
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web
Imports System.Web.HttpContext
#End Region

Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Operations"

    ''' <summary>
    ''' Action is matched against the letters in the Select Case. Any other letter writes no audit
    ''' entry and runs no handler, but the previous mode is still saved to ViewState and page state
    ''' is still persisted at the end. Passing blnFrmShowMsg as True only skips the audit calls. The
    ''' function never assigns a return value, so callers get Nothing.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            Dim StrScreenName As String
            Dim StrMainPgName As String
            Dim StrMPTPageName As String
            Dim StrAction As String
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Saved before any case changes the tag, so it holds the mode the page was in when the
            ' button was pressed. For example, a tag of "M" stores "M", which Print and Execute
            ' later restore. An empty tag stores an empty string.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' The hidden field carries the routing values sent back on every redirect. Position 1
            ' is the main page (MID, and also the page name written to the audit), position 2 the
            ' screen (SCR, and also the prefix of the CALLED session key), position 3 MPT and
            ' position 4 ACR.
            StrMainPgName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScreenName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPTPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAction = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Most cases follow one outline: an optional audit entry, then either the view-mode
            ' hand-off to the add page or the local handler. V and P never redirect. L leaves the
            ' tag untouched in its local branch. Z has its own child-page exit.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit row records the session's unique id, the user id, the main
                        ' page name, today's date in the application date format and a label
                        ' naming the action. Only the label changes from case to case.
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' In view mode the action is not carried out on this page. It is handed to the
                    ' add page through the CALLED session entry and the redirect below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen name followed by "CALLED". Session.Add replaces
                        ' any earlier value under that key, so only the latest letter is kept.
                        Session.Add(StrScreenName & "CALLED", "F")
                        ' The tag is changed before the two save calls below, so they run with the
                        ' new action already set.
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Redirect with False does not end the response, so execution continues
                        ' past the Select and the two save calls at the end run a second time.
                        If IsChildPage = True Then
                            ' Child pages add CHILD=YES to the query string. For example, with
                            ' hidden values X, Y, Z and W, the target is
                            ' StrAddPageName?ACR=W&MID=X&SCR=Y&MPT=Z&SCRTYP= followed by
                            ' StrScrType and then &CHILD=YES.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        ' Draft runs locally outside view mode. F and C are the only cases that
                        ' pass True as the third argument to FnChangeColValues. V and D pass
                        ' False, and the rest leave it at its default.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no view-mode check and never redirects. It sets the tag to V and
                ' reopens the main page through ProcMainPgOpenAction.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' Passing False here matches the Delete branch below, not the Draft and
                    ' Confirm branches that pass True.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add and the cases after it repeat the same split. After a redirect, the letter
                ' stored under CALLED is the only thing that tells the add page which button was
                ' pressed.
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        ' The tag becomes N before ProcAddAction runs, so the add handler sees the
                        ' page already in add mode.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel differs from the other cases. On a top-level page in view mode it
                ' redirects and exits at once. On a child page it never redirects and always ends
                ' with ProcBtnUp.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Only top-level pages redirect here. A child page in view mode has
                        ' already stored the CALLED entry and saved state, and then falls through
                        ' to the ProcBtnUp branch below.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                              "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                              StrScrType, False)
                            ' Leaving here skips the save calls after the Select, which have just
                            ' run above.
                            Exit Function
                        End If
                    End If
                    ' This branch is reached by every child page, whether or not it was in view
                    ' mode.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' Records in Session that the up button was triggered. The Exit Function
                        ' that follows skips the final save calls.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a top-level page outside view mode reaches the ordinary cancel
                        ' handler, with the tag set to Z first.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If

                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        ' Confirm, like Draft, passes True as the third argument.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                ' Clear follows the common view-mode hand-off, but its local branch below differs
                ' from every other case.
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        ' Clear runs without changing the tag, so the page stays in whatever mode
                        ' it was in before.
                        ProcClearAction()
                    End If


                ' Print has no view-mode check and never redirects, so it behaves the same in
                ' every mode.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' The tag is P only while ProcPrintAction runs.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Restores the mode saved at the top, so printing does not leave the page in
                    ' P. For example, "M" goes to P and then back to "M". If the earlier tag was
                    ' empty, the tag becomes an empty string.
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")))

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft and the GetUnauthorised case below differ from the common outline only
                ' in their letter, audit label and local handler.
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute follows the common outline, but in its local branch it restores the
                ' earlier mode the way Print does.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")) _
                       , "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) _
                       , Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAction & "&MID=" & StrMainPgName &
                                          "&SCR=" & StrScreenName & "&MPT=" & StrMPTPageName & "&SCRTYP=" &
                                          StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Only the local branch restores the mode. After a view-mode hand-off the
                        ' tag stays E.
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")))
                    End If

            End Select
            ' These calls run after every case except the two Cancel exits. After a view-mode
            ' redirect they are the second save of the same state.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Throw without an argument rethrows the caught exception with its original stack
            ' trace, so callers see the failure unchanged.
            Throw
        End Try
    End Function
#End Region

End Class
