Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports system.web.ui.HtmlControls

Imports System.Security.Cryptography

Imports WELNONOFRW
Imports WELNONOFRW.FRW

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

#Region "Class LevelVariables"

#End Region

    ''' <summary>
    ''' Runs when the hidden error-message button posts back with the user's answer in
    ''' HdnErrMsgvalue. It takes one of three paths: an override that re-runs the last toolbar
    ''' action, a return to the parent menu when IsFromPostBack is "True", or a restore of the
    ''' previous toolbar state. ViewState flags set by other handlers, such as IsFromEvent from the
    ''' text-change handlers below, decide which path is taken.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick

        Try
            Dim blnExpErrRes As Boolean = False
            Dim strMsgAnswer As String
            Dim values() As String
            Dim blnAllowErrOverride As Boolean
            strMsgAnswer = HdnErrMsgvalue.Value
            ' The override is allowed only when the answer is "Y" and the stored return message
            ' holds a BREXCEPTIONS entry. And, unlike AndAlso, evaluates both sides, so
            ' FnIsMsgTypeExist runs whatever the answer is.
            blnAllowErrOverride = strMsgAnswer = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions"))
            If blnAllowErrOverride = True Then
                ' blnAllowOverride is the same flag FnDeleteValues passes to FnDeleteFrmDB.
                blnAllowOverride = True
                ' The operation tag goes back to the action saved in PreTBAction before the
                ' toolbar action held in ToolTxt is run again.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Cleared so the same answer is not read again by a later postback of this button.
                HdnErrMsgvalue.Value = ""
            Else

                ' ViewState values are compared as strings, so only the exact text "True" takes
                ' this path. It leaves the screen for the menu entry that ProcBtnUp looks up.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"

                    ' Part 2 of HdnPageQryStrVal is the screen id, the value procInitEntVar stores
                    ' as evScrId. The two session entries kept under that prefix are set to
                    ' Nothing before leaving.
                    Dim key As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(key & "EntColl") = Nothing
                    Session(key & "Dsflds") = Nothing
                    Exit Sub
                End If

                ' IsFromEvent holds either a plain flag or "True#ControlId", as the text-change
                ' handlers write it. Splitting "True#TXTCusID" gives two parts, so the flag
                ' becomes "True" and focus returns to TXTCusID. A value with more than two parts
                ' matches no case and is left unchanged.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    values = ViewState("IsFromEvent").Split("#")

                    Select Case values.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = values(0)
                        Case 2
                            ViewState("IsFromEvent") = values(0)
                            SetFocus(values(1))
                    End Select
                End If


                ' Anything other than "True" means the answer belongs to a toolbar action rather
                ' than to a field event.
                If ViewState("IsFromEvent") <> "True" Then

                    If ToolTxt.Value = "C" Then

                        ' For a "C" action with a PROCESS message, an "N" answer marks the action
                        ' for cancelling below. Any other answer on a page with a child page keeps
                        ' the current operation tag in OprtnTagTemp and sets the action to restore
                        ' to "M".
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strMsgAnswer = "N" Then
                                blnExpErrRes = True
                            ElseIf blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If

                    End If

                    ' Runs on every non-event path, ahead of the cancel and view branches below.
                    FnRetriveFromDs()

                    ' Worked case: ToolTxt "C", a PROCESS message and answer "N" set PreTBAction
                    ' to "Z" here, so after the lines below ToolTxt is "Z", the same value
                    ' procInitEntVar gives evOprtnTag at the start.
                    If blnExpErrRes Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Each non-event path ends by copying PreTBAction into both the operation tag
                    ' and ToolTxt, so the column and the hidden toolbar field agree afterwards.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else

                    ' The event path only resets the flag, so the next answer to a toolbar message
                    ' takes the normal path.
                    ViewState("IsFromEvent") = "False"

                End If
            End If
        Catch ex As Exception
            ' Each event handler in this file ends the same way: the exception is published, a
            ' message built from Err and the current language goes into the session, and the
            ' browser is sent to the shared error page.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Clears the page's fields as the request ends. For a value-type field such as a Boolean,
    ''' assigning Nothing gives its default value, which is False for a Boolean.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try

            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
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
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub ADDADDRESS_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ADDADDRESS.ServerClick
        Try
            ' The stored address passes through FnChangeAttrib before the dialog script below
            ' reads it from the hidden field.
            HDNCusAdd.Value = FnChangeAttrib(HDNCusAdd.Value)
            ''*** FOR UPDATE ON VIEW MODE
            If ToolTxt.Value = "V" Or ToolTxt.Value = "U" Or ToolTxt.Value = "H" Then
                ' In modes V, U and H the dialog receives "Y" through argobject.strtag. This
                ' handler only ever sets the flag and never clears it, so in other modes it keeps
                ' its previous value.
                HDNHdnRead.Value = "Y"
            End If

            ' The startup script opens UL_Address.aspx as a modal dialog with the read flag and
            ' the current address, then writes the dialog's str result back into HDNCusAdd.
            ' FnAssignToDataset later copies that field into both CusAdd and SAM_tAddDetl.ADDRESS.
            Dim str As String
            str = "<script language='javascript'>var objAdd=new Object(); var argobject=new Object();" + _
             "argobject.strtag=document.getElementById('HDNHdnRead').value; argobject.str=document.getElementById('HDNCusAdd').value; " + _
             "objAdd=window.showModalDialog('/Includes/UL_Address.aspx',argobject, 'dialogHeight: 270px; dialogWidth: 600px;edge: Sunken;directories=no;center: Yes;help: no;scrollbars=no; resizable: No; status: no;toolbar=no;menubar=no;location=no; modal=yes;titlebar=no;');" + _
            "document.getElementById('HDNCusAdd').value=objAdd.str;document.getElementById('ADDADDRESS').focus();</script>"
            ' Both address buttons register under the key "Address". A startup script key is
            ' emitted only once per request, and each postback here comes from a single click.
            RegisterStartupScript("Address", str)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub ADDNomineeAdd_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ADDNomineeAdd.ServerClick
        Try
            ' Same flow as ADDADDRESS_ServerClick, but for the nominee address in HDNNomAdd with
            ' its read flag in HDNNomRead. FnAssignToDataset copies these into NomAdd and
            ' NomineeAdd.
            HDNNomAdd.Value = FnChangeAttrib(HDNNomAdd.Value)
            ''*** FOR UPDATE ON VIEW MODE
            If ToolTxt.Value = "V" Or ToolTxt.Value = "U" Or ToolTxt.Value = "H" Then
                HDNNomRead.Value = "Y"
            End If
            Dim str As String
            str = "<script language='javascript'>var objAdd=new Object(); var argobject=new Object();" + _
             "argobject.strtag=document.getElementById('HDNNomRead').value; argobject.str=document.getElementById('HDNNomAdd').value; " + _
             "objAdd=window.showModalDialog('/Includes/UL_Address.aspx',argobject, 'dialogHeight: 270px; dialogWidth: 600px;edge: Sunken;directories=no;center: Yes;help: no;scrollbars=no; resizable: No; status: no;toolbar=no;menubar=no;location=no; modal=yes;titlebar=no;');" + _
            "document.getElementById('HDNNomAdd').value=objAdd.str;document.getElementById('ADDNomineeAdd').focus();</script>"
            RegisterStartupScript("Address", str)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Handles a change to the customer id box. The result of FnUIEventRtnFuncs chooses between
    ''' showing a message page and applying the returned values to the form.
    ''' </summary>
    Private Sub TXTCusID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTCusID.TextChanged
        ' While blnMnuRefused is set, the handler stops before doing any work.
        If blnMnuRefused Then Exit Sub
        Try
            Me.TXTCusID.Attributes.Add("OnTextChanged", "fnOnProcessStart();")
            Dim TXTCusIDRes As Object
            TXTCusIDRes = FnUIEventRtnFuncs("TXTCusID", "TextChanged")
            Dim TXTCusIDSplRes As String
            ' The Object result is compared with the string "-1" through late binding. Any result
            ' other than "-1" shows a message page.
            If TXTCusIDRes <> "-1" Then
                ' When the user answers that message, the "True#TXTCusID" marker makes
                ' btnHdnErrMsg_ServerClick skip the toolbar restore and put focus back on this
                ' box.
                ViewState("IsFromEvent") = "True#TXTCusID"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' evOMSplValue starts as "" in procInitEntVar. A non-empty value is emitted
                ' unchanged as a startup script under the key TXTCusID, so it has to be complete
                ' script markup.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    TXTCusIDSplRes = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("TXTCusID", TXTCusIDSplRes)
                End If
                SetFocus("TXTCusID")
            End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as TXTCusID_TextChanged for the nominee id box, with "True#TXTNominID" as the
    ''' marker and TXTNominID as both the script key and the focus target.
    ''' </summary>
    Private Sub TXTNominID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTNominID.TextChanged
        If blnMnuRefused Then Exit Sub
        Try
            Me.TXTNominID.Attributes.Add("OnTextChanged", "fnOnProcessStart();")
            Dim TXTNominIDRes As Object
            TXTNominIDRes = FnUIEventRtnFuncs("TXTNominID", "TextChanged")

            If TXTNominIDRes <> "-1" Then
                ViewState("IsFromEvent") = "True#TXTNominID"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)

            Else
                FnRetriveFromDs()

                FnAssgnSessValFrmOM()
                Dim TXTNominIDSplRes As String
                If FnRtnColValue("evOMSplValue") <> "" Then
                    TXTNominIDSplRes = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("TXTNominID", TXTNominIDSplRes)
                End If
                SetFocus("TXTNominID")

            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds ColnEntVar, the named values that FnDeleteValues serializes with dsFlds and reads
    ''' back from the reply. Each element is a Collection with two keyed items: the value under
    ''' INNERTEXT and the name under NAME. The names, such as evOprtnTag and evOMSplValue, are the
    ''' ones other methods pass to FnRtnColValue and FnChangeColValues.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards any earlier array and leaves 24 fresh slots, 0 to
            ' 23. A new entry needs this bound raised, or its assignment throws
            ' IndexOutOfRangeException.
            ReDim ColnEntVar(23)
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
            ' Parts 1, 2 and 4 of HdnPageQryStrVal fill evMnuId, evScrId and evAccessRights.
            ' ProcBtnUp builds that value in the same part order.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z", the same value btnHdnErrMsg_ServerClick sets after
            ' a cancelled action.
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
            ' The ASP.NET session id serves as evGenUniqueID, so it stays the same for every
            ' request in one session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' Rethrows unchanged and leaves reporting to the caller.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Finds the menu entry above this screen and sends the browser there through the client
    ''' function FnLinkUp. If the lookup returns no rows, no script is registered, yet
    ''' btnHdnErrMsg_ServerClick still clears its session entries and exits.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsMenu As New DataSet

            ' The first argument joins the screen id, the user id and the current time of day into
            ' one string. The menu id, user id and job role follow it.
            dsMenu = ObjOmMgr.FnGetUpMenuDetl((FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))


            If dsMenu.Tables.Count > 0 AndAlso dsMenu.Tables(0).Rows.Count > 0 Then
                Dim drow As DataRow
                drow = dsMenu.Tables(0).Rows(0)
                Dim strTmpPg, link As String
                Dim MnuType As String

                ' HdnPageQryStrVal is borrowed so that FnRetPageHdnVal can read the returned
                ' entry. For a row with MId "10", ScrId "S5", MenuPath "P" and AccessRights "R" it
                ' becomes "10|S5|P|R", and parts 4, 1, 2 and 3 then supply ACR, MID, SCR and MPT.
                strTmpPg = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drow("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drow("AccessRights"), "String")

                link = FnChkDBNull(drow("link"), "String")
                MnuType = FnChkDBNull(drow("MnuType"), "String")
                Dim strRes As String
                ' An entry of type "M" is opened by its link alone. Any other type gets the four
                ' values as a query string, as in link?ACR=R&MID=10&SCR=S5&MPT=P.
                If MnuType = "M" Then ' For Menu
                    strRes = link
                Else
                    strRes = link & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If


                ' Restored so the current page keeps its own menu id, screen id, path and rights.
                HdnPageQryStrVal.Value = strTmpPg

                drow = Nothing

                Dim strscript As String
                strscript = "<SCRIPT language='javascript'>FnLinkUp('" & strRes & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strscript)
            End If
        Catch ex As Exception
            ' Rethrows to btnHdnErrMsg_ServerClick, whose Catch publishes the error and redirects
            ' to the error page.
            Throw
        End Try
    End Sub


End Class
