' Handles toolbar actions for an ASP.NET page by turning a one-letter action code into audit
' logging, state changes and either a redirect or a local handler call. The current operation tag
' (read with FnRtnColValue and written with FnChangeColValues under "evOprtnTag") decides the
' path. While the tag is "V", most actions record the letter in session, save page state and
' redirect to StrAddPageName with values taken from the hidden query-string field. Otherwise the
' matching Proc…Action method runs on this page. Except for a few early exits, the function ends
' by calling AsgnEntColintoStorage and AsgnDsfldsintoSession again.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Web.HttpUtility

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Action is a single letter matched case-sensitively in the Select below; unmatched letters
    ''' only run the closing storage calls. Passing blnFrmShowMsg as True skips every audit call. No
    ''' value is assigned to the result, so callers receive Nothing.
    ''' </summary>
    Private Function FnToolbarActions(ByVal [Action] As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        Try
            Dim strSessionValuesToRes As String
            Dim strMnuId As String
            Dim StrFirstParam As String
            Dim StrAcrId As String

            If Not blnFrmShowMsg And (Strings.Right(FnRtnColValue("evOprtnTag"), 1) = [Action]) Then

            End If

            ' Saves the last character of the current tag before any case changes it, so "P" and
            ' "E" can restore it afterwards. For example, a tag of "V" stores "V" here.
            Me.ViewState("PreTBAction") = Strings.Right(FnRtnColValue("evOprtnTag"), 1)

            ' Reads slots 1 to 4 of the hidden field. The redirects use them in a different order:
            ' slot 4 goes to ACR, slot 1 to MID, slot 2 to SCR and slot 3 to MPT. Keep this
            ' mapping if the URL is changed.
            StrFirstParam = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            StrAcrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            strMnuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strSessionValuesToRes = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            ' Most cases share one shape: an optional audit row, then either the view-mode
            ' redirect or, when the tag is not "V", a tag change followed by the local handler.
            ' "V" and "P" have no redirect branch, and "Z" differs for child pages.
            Select Case [Action]
                Case "F"
                    If Not blnFrmShowMsg Then
                        ' The audit row uses the session's UNQID and evUsrId, hidden slot 1 and
                        ' today's date formatted with Global_asax.DateFormat. Only the last
                        ' argument differs between cases; here it is "Draft".
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The redirect path runs only when the stored tag is exactly "V"; any other
                    ' tag handles the action in place.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is hidden slot 2 followed by "CALLED". HttpSessionState.Add
                        ' replaces an existing key, so the key holds the most recent letter, here
                        ' "F".
                        Session.Add(StrAcrId & "CALLED", "F")

                        FnChangeColValues("evOprtnTag", [Action], False)

                        ' These run after the tag change and before the redirect, so whatever they
                        ' store already carries the new action letter.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' The False argument lets the request continue after the redirect is
                            ' queued. Control then leaves the Select and reaches the closing
                            ' storage calls. Child pages get "&CHILD=YES" added to the same URL.
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' "F" and "C" pass True as the third argument; every other case here
                        ' passes False.
                        FnChangeColValues("evOprtnTag", [Action], True)
                        ProcDraftAction()
                    End If
                    Exit Select
                ' View does not check the current tag. It always sets the tag to "V" and opens the
                ' main page, which means later toolbar actions take their redirect branches.
                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", [Action], False)
                    ProcMainPgOpenAction()
                    Exit Select
                ' Delete follows the shared shape with the audit label "Delete" and
                ' ProcDeleteAction as the local handler.
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcDeleteAction()
                    End If
                    Exit Select
                ' Add follows the shared shape with the label "Add" and ProcAddAction as the local
                ' handler.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcAddAction()
                    End If
                    Exit Select
                ' Modify follows the shared shape with the label "Modify" and ProcEditAction as
                ' the local handler.
                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcEditAction()
                    End If
                    Exit Select
                ' Cancel is the only case whose redirect depends on the page not being a child
                ' page.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' A non-child page in view mode redirects without "&CHILD=YES" and exits
                        ' at once, so the closing storage calls do not run a second time.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' A child page reaches this point whether or not it came from view mode. It
                    ' calls ProcBtnUp, sets Session("BtnTriggered") to "BtnUp" and exits before
                    ' the closing storage calls. In that path the tag is changed only if the
                    ' view-mode block above already did it.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ' Only a non-child page whose tag is not "V" reaches the local cancel
                        ' handler.
                        ProcCancelAction()
                    End If
                    Exit Select
                ' Confirm follows the shared shape with the label "Confirm". Like "F", it passes
                ' True when setting the tag before ProcConfirmAction.
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], True)
                        ProcConfirmAction()
                    End If
                    Exit Select
                ' Approval follows the shared shape with the label "Approval" and
                ' ProcApprovalAction as the local handler.
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcApprovalAction()
                    End If
                    Exit Select
                ' Reject follows the shared shape with the label "Reject" and ProcRejectAction as
                ' the local handler.
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcRejectAction()
                    End If
                    Exit Select
                ' Clear follows the shared shape with the label "Clear".
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other local branches, this one calls the handler without
                        ' first writing "L" into the tag, so the tag keeps its earlier value.
                        ProcClearAction()
                    End If
                    Exit Select
                ' Print always runs locally, whatever the current tag. It has no redirect branch.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", [Action], False)
                    ProcPrintAction()
                    ' Puts back the saved character after printing, so print does not leave the
                    ' page in a "P" state. For example, tag "M" becomes "P" during ProcPrintAction
                    ' and then "M" again. Only the final character is restored, so a longer tag
                    ' such as "XM" would come back as "M".
                    FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), False)
                    Exit Select
                ' History follows the shared shape with the label "History" and
                ' ProcGetHistoryAction as the local handler.
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcGetHistoryAction()
                    End If
                    Exit Select
                ' GetDraft follows the shared shape with the label "GetDraft" and
                ' ProcGetDraftAction as the local handler.
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcGetDraftAction()
                    End If
                    Exit Select
                ' GetUnauthorised follows the shared shape with the label "GetUnauthorised" and
                ' ProcGetUnauthorised as the local handler.
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcGetUnauthorised()
                    End If
                    Exit Select
                ' Execute redirects from view mode like the other cases. Run locally, it behaves
                ' like print: the tag becomes "E" only while ProcExecuteAction runs.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrAcrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", [Action], False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strSessionValuesToRes & "&MID=" & StrFirstParam & "&SCR=" & StrAcrId & "&MPT=" & strMnuId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", [Action], False)
                        ProcExecuteAction()
                        ' Restores the character saved in PreTBAction, exactly as print does. The
                        ' view-mode redirect branch above leaves the tag at "E" instead.
                        FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), False)
                    End If
                    Exit Select
            End Select
            ' Reached after every case except the early exits in "Z". On redirect branches this is
            ' the second call of the pair, made after Response.Redirect has been issued with
            ' endResponse False.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            Throw
        End Try
    End Function
End Class
