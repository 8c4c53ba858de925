' Turns a one-letter toolbar command into an audit entry, a change to the record's operation tag,
' and either a redirect or a call to the page procedure for that command. The operation tag is the
' shared state. It is read through FnRtnColValue("evOprtnTag") and written through
' FnChangeColValues. When the tag is "V", most commands record themselves in session and hand off
' to the page named by StrAddPageName. Otherwise they run their procedure on this page. Navigation
' context is read from the hidden field HdnPageQryStrVal and forwarded in the redirect query
' string. Entity values are pushed to storage and session before each redirect and again after the
' dispatch.
#Region "Imports..."

Imports System
Imports System.Web
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDateWeb
Imports WELNONOFRW.FRW
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
#End Region

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

#Region "Private Function"

#Region " Confirmation & Audit "

#Region " Toolbar Actions Procedure..."

    ''' <summary>
    ''' Action is the toolbar letter. When blnFrmShowMsg is True, the audit row is not written. This
    ''' lets a caller re-enter the function, for example after a message, without logging the same
    ''' command twice. Unknown letters match no Case and only reach the final storage and session
    ''' save.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        Try

            ' Keeps the last character of the tag in use before this command. Print and Execute
            ' put it back after their procedures run, so the screen returns to its earlier mode.
            ' For example, a tag of "V" is saved as "V".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            'Getting Main Page Session Value
            Dim strMPID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            'Getting Current Page Session value
            Dim StrSID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) 'PgSession

            'Getting Main Page Tree Position
            Dim strPosition As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3) 'Position

            ' Positions 1 to 4 of the hidden value hold the main page id, the current page session
            ' id, the tree position and the ACR value. All four are needed to rebuild the query
            ' string for the target page.
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Every branch but "V" and "P" first checks whether the screen is in view mode ("V").
            ' View mode means the command must open another page rather than act on the current
            ' form.
            Select Case Action

                Case "F"

                    ' Each branch writes one audit row: session unique id, "Screen", user id, main
                    ' page id, today's date in the application-wide format, and a label for the
                    ' command. Only the label differs between branches.
                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")

                    End If

                    ' In view mode the command is passed to the other page. The session key is the
                    ' page session id plus "CALLED", so a session id of "s12" stores "F" under
                    ' "s12CALLED".
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "F")

                        ' The tag has to be changed before the values are copied to storage and
                        ' session, so the copies carry the new mode to the target page.
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            ' Passing False to Redirect lets this request finish instead of ending
                            ' at once. Execution therefore continues to the save after the Select.
                            ' For example, ACR "a", MID "m", SCR "s", MPT "p" and SCRTYP "t" give
                            ' "?ACR=a&MID=m&SCR=s&MPT=p&SCRTYP=t&CHILD=YES". The CHILD part is
                            ' added only for child pages.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        ' Outside view mode the command runs here. Draft and Confirm are the only
                        ' branches that pass True as the third argument when changing the tag.
                        ' Every other branch uses the two-argument form.
                        FnChangeColValues("evOprtnTag", Action, True)

                        ProcDraftAction()

                    End If

                ' View never redirects and never checks the current tag. It always sets the tag to
                ' "V" and reopens the main page content through ProcMainPgOpenAction.
                Case "V"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")

                    End If

                    FnChangeColValues("evOprtnTag", Action)

                    ProcMainPgOpenAction()

                Case "D"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")

                    End If

                    ' Delete follows the same hand-off pattern: redirect when in view mode,
                    ' otherwise set the tag and run ProcDeleteAction on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "D")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcDeleteAction()

                    End If

                ' Add follows the shared pattern. From view mode it opens the target page;
                ' otherwise ProcAddAction runs here.
                Case "N"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSID & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)
                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Modify follows the same rule, with ProcEditAction used when the screen is not in
                ' view mode.
                Case "M"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "M")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcEditAction()

                    End If

                ' Cancel differs from the other branches. A redirect from view mode happens only
                ' on a non-child page. A child page, whether in view mode or not, goes back
                ' through ProcBtnUp instead.
                Case "Z"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "Z")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        ' A child page in view mode still gets its tag changed and its values
                        ' saved above, but it does not redirect. It falls through to the ProcBtnUp
                        ' path below.
                        If Not IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                            ' Leaving here skips the storage and session save at the end of the
                            ' function. That save already happened just before the redirect.
                            Exit Function

                        End If

                    End If

                    If IsChildPage Then

                        ProcBtnUp()

                        ' Records in session that the button-up path was taken, so code that reads
                        ' "BtnTriggered" later can tell that the child page was cancelled upward.
                        Session("BtnTriggered") = "BtnUp"

                        ' Returning here also skips the final save. The child path relies on the
                        ' save done in the view-mode block, when that block ran.
                        Exit Function

                    Else

                        ' On a non-child page outside view mode, Cancel sets the tag and runs
                        ' ProcCancelAction on this page.
                        FnChangeColValues("evOprtnTag", Action)

                        ProcCancelAction()

                    End If

                ' Confirm redirects from view mode. Otherwise, like Draft, it changes the tag with
                ' the third argument set to True before running ProcConfirmAction.
                Case "C"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "C")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action, True)

                        ProcConfirmAction()

                    End If

                ' Approval and Reject below use the shared pattern, with ProcApprovalAction and
                ' ProcRejectAction as their local procedures.
                Case "A"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "A")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcApprovalAction()

                    End If

                Case "R"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "R")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcRejectAction()

                    End If

                ' Clear redirects from view mode like the others. Outside view mode it leaves the
                ' tag as it is and only runs ProcClearAction.
                Case "L"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "L")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        ProcClearAction()

                    End If

                ' Print runs the same way in every mode: no view-mode check and no redirect.
                Case "P"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")

                    End If

                    FnChangeColValues("evOprtnTag", Action)

                    ProcPrintAction()

                    ' Puts back the tag saved at the start, so printing does not leave the screen
                    ' in "P" mode.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                ' History, Get Draft and Get Unauthorised below follow the shared pattern, each
                ' calling its own retrieval procedure when not in view mode.
                Case "H"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "H")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcGetHistoryAction()

                    End If

                Case "G"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "G")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)

                        ProcGetDraftAction()

                    End If

                Case "U"

                    If Not blnFrmShowMsg Then

                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        Session.Add(StrSID & "CALLED", "U")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession()

                        If IsChildPage Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)

                        Else

                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()

                    End If

                ' Execute uses the shared hand-off from view mode. Outside view mode it behaves
                ' like Print.
                Case "E"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrSID & "CALLED", "E")

                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType & "&CHILD" & "=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID" & "=" & strMPID & "&" & "SCR" & "=" & StrSID & "&" & "MPT" & "=" & strPosition & "&SCRTYP" & "=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' As with Print, the earlier tag is restored once ProcExecuteAction
                        ' returns, so "E" is not left as the screen's mode.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If

            End Select
            ' Runs after every branch that did not exit early. It saves the latest tag and field
            ' values, including after a redirect issued with False, so the next page sees the
            ' final state.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' The exception is rethrown unchanged, so any failure in auditing, redirecting or a
            ' page procedure reaches the caller with its original stack trace.
            Throw

        End Try
    End Function

#End Region

#End Region


#End Region
End Class
