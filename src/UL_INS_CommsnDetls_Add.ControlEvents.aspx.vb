Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Security.Cryptography
Imports System.Web.Mail.SmtpMail

Imports TTDateWeb

Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler

Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Handles the page's postback events and keeps per-screen state between requests. The hidden
    ''' message button resumes work after a client-side confirmation box in one of three ways: it
    ''' replays the toolbar action with override, it navigates up the menu, or it restores the
    ''' previous toolbar mode. The account-ID text change records itself in ViewState("IsFromEvent")
    ''' when it shows a message, so the later button click only restores focus. Screen-level state
    ''' lives in Session under keys built from field 2 of HdnPageQryStrVal: entity variables go
    ''' under "EntColl" and the field dataset under "Dsflds", and the up-navigation path clears
    ''' both. The menu helpers briefly rewrite HdnPageQryStrVal to build target URLs, and the event
    ''' handlers publish errors and redirect to the shared error page.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnCancelMode As Boolean
        Dim strMsgAnswer As String

        Try

            ''to check errormessage after click ok button
            blnCancelMode = False
            ' The hidden field holds the user's answer from the client-side message box, and the
            ' branches below test it for "Y" and "N".
            strMsgAnswer = HdnErrMsgvalue.Value

            ' A business-rule exception confirmed with "Y" sets blnAllowOverride and resets the
            ' operation tag to the previous toolbar action, then reruns the current toolbar
            ' action. Clearing the answer afterwards keeps a later postback from replaying the
            ' action again.
            If strMsgAnswer = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""

            Else
                ' When this flag is "True", the click sends the user up one menu level instead of
                ' resuming the screen. For a child page, Session("BtnTriggered") is set so the
                ' next load can skip reloading its data.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then

                        'Inserted to avoid reload of datas.

                        Session("BtnTriggered") = "BtnUp"

                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim key As String
                    ' Clearing both screen-keyed entries makes the next visit rebuild its entity
                    ' collection through procInitEntVar and start without cached field data.
                    key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(key & "EntColl") = Nothing
                    Session(key & "Dsflds") = Nothing
                    Return

                Else
                    ' The value may carry "flag#controlId". For example, the account-ID handler
                    ' stores "True#TXTAcctID", which splits into two parts, so the flag becomes
                    ' "True" and focus returns to TXTAcctID. A value with three or more parts is
                    ' left unchanged.
                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        Dim Values() As String = ViewState("IsFromEvent").Split("#")
                        Select Case Values.Length
                            Case 0

                                ViewState("IsFromEvent") = "False"
                            Case 1

                                ViewState("IsFromEvent") = Values(0)

                            Case 2

                                ViewState("IsFromEvent") = Values(0)
                                SetFocus(Values(1))
                        End Select

                    End If
                    ' When the click follows a control event, only the flag is reset to "False"
                    ' and the record state is not rebuilt.
                    If ViewState("IsFromEvent") <> "True" Then
                        ' For toolbar action "C" with a Process message, answer "N" selects cancel
                        ' mode. Any other answer keeps editing; on pages with a child page it also
                        ' saves the current operation tag in OprtnTagTemp and switches the
                        ' previous action to "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                                If strMsgAnswer = "N" Then
                                    blnCancelMode = True
                                Else
                                    If blnHasChildPage Then
                                        ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                        ViewState("PreTBAction") = "M"
                                    End If
                                End If
                            End If
                        End If

                        ' Field values are reloaded from the dataset before the cancel or mode
                        ' change acts on them.
                        FnRetriveFromDs()
                        If blnCancelMode Then
                            ViewState("PreTBAction") = "Z"
                            ProcCancelAction()

                        ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If


                        ' Whichever branch ran, the operation tag and ToolTxt both end up equal to
                        ' PreTBAction, so the next postback sees the restored mode.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ToolTxt.Value = ViewState("PreTBAction")

                        FnRecModifyStatus(True)


                        FnChangeToPreTBAction()
                    Else
                        ViewState("IsFromEvent") = "False"
                    End If
                End If
            End If
        Catch ex As Exception
            ' The error is published, a message in the current language is stored in Session for
            ' the error page, and the request is redirected there.
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
            ' These page fields are cleared at the end of every request, so anything needed on the
            ' next request must already be in ViewState or Session.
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
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub TXTAcctID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTAcctID.TextChanged
        ' When blnMnuRefused is set, the handler exits before any event processing.
        If blnMnuRefused Then Exit Sub
        Try


            TXTAcctID.Attributes.Add("OnTextChanged", "fnOnProcessStart();")
            Dim IsFromEvent As Object
            IsFromEvent = FnUIEventRtnFuncs("TXTAcctID", "TextChanged")

            ' Any result other than "-1" shows the message page and stores "True#TXTAcctID". This
            ' lets btnHdnErrMsg_ServerClick restore focus after the user answers; the handler
            ' returns before SetFocus below.
            If Not IsFromEvent = "-1" Then
                ViewState("IsFromEvent") = "True" & "#" & "TXTAcctID"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Return
            Else
                ' With "-1", field values are reloaded and session values are assigned from the OM
                ' result. A non-empty evOMSplValue is then emitted as a startup script keyed
                ' "TXTAcctID".
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                Dim strOMSessionScript As String
                If Not (FnRtnColValue("evOMSplValue") = "") Then
                    strOMSessionScript = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("TXTAcctID", strOMSessionScript)
                End If
            End If

            SetFocus("TXTAcctID")

        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub procInitEntVar()

        Try

            ReDim ColnEntVar(23)


            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)

            ColnEntVar(4) = New Collection
            ' Fields 1, 2 and 4 of the pipe-delimited HdnPageQryStrVal supply the menu id, screen
            ' id and access rights, the same field order that ProcBtnUp writes.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)

            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)


            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)


            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)

            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)


        Catch ex As Exception
            ' The exception is rethrown, so the caller handles it.
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Finds the parent menu entry and makes the browser navigate to it through a startup script.
    ''' Errors go back to the caller; in btnHdnErrMsg_ServerClick they are published and redirected.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try

            Dim dsTskDefDet As DataSet

            dsTskDefDet = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' its value differs between calls.
            dsTskDefDet = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' With no table or no row, no script is registered and the page stays where it is.
            If dsTskDefDet.Tables.Count > 0 AndAlso dsTskDefDet.Tables(0).Rows.Count > 0 Then
                Dim drTskDefDet As DataRow
                drTskDefDet = dsTskDefDet.Tables(0).Rows(0)

                Dim Strtmp As String
                Strtmp = HdnPageQryStrVal.Value

                ' HdnPageQryStrVal is overwritten with "MId|ScrId|MenuPath|AccessRights" of the
                ' parent entry so that FnRetPageHdnVal below reads the parent's fields. The
                ' original value is restored from Strtmp before the script is registered.
                HdnPageQryStrVal.Value = FnChkDBNull(drTskDefDet.Item("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("AccessRights"), "String")

                Dim Link, UpLink, Mtype As String
                Link = FnChkDBNull(drTskDefDet.Item("link"), "String")
                Mtype = FnChkDBNull(drTskDefDet.Item("MnuType"), "String")
                ' MnuType "M" uses the link as is. Otherwise, link "p.aspx" with AccessRights "R",
                ' MId "12", ScrId "S5" and MenuPath "A" gives "p.aspx?ACR=R&MID=12&SCR=S5&MPT=A".
                If Mtype = "M" Then
                    UpLink = Link
                Else
                    UpLink = Link & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If


                HdnPageQryStrVal.Value = Strtmp
                drTskDefDet = Nothing
                Dim strScript As String
                ' Navigation happens in the browser when the startup script calls FnLinkUp with
                ' the built URL.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & UpLink & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If

        Catch ex As Exception

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as ProcBtnUp but reads the top menu entry through FnGetTopMenuDetl. It
    ''' registers its script under "CloseMenu" and still calls FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()

        Try
            Dim dsTskDefDet As DataSet

            dsTskDefDet = New DataSet
            dsTskDefDet = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If dsTskDefDet.Tables.Count > 0 AndAlso dsTskDefDet.Tables(0).Rows.Count > 0 Then
                Dim drTskDefDet As DataRow
                drTskDefDet = dsTskDefDet.Tables(0).Rows(0)

                Dim Strtmp As String
                Strtmp = HdnPageQryStrVal.Value

                ' HdnPageQryStrVal is overwritten and then restored in the same way as in
                ' ProcBtnUp, so the URL parameters come from the top entry.
                HdnPageQryStrVal.Value = FnChkDBNull(drTskDefDet.Item("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTskDefDet.Item("AccessRights"), "String")

                Dim Link, TopLink, Mtype As String
                Link = FnChkDBNull(drTskDefDet.Item("link"), "String")
                Mtype = FnChkDBNull(drTskDefDet.Item("MnuType"), "String")
                If Mtype = "M" Then
                    TopLink = Link
                Else
                    TopLink = Link & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If

                HdnPageQryStrVal.Value = Strtmp
                drTskDefDet = Nothing
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & TopLink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If

        Catch ex As Exception

            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", so every request for the
    ''' same screen in this session shares one entry. GetEntColFrmStorage reads it back, and
    ''' btnHdnErrMsg_ServerClick clears it on up-navigation.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim key As String
            key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(key & "EntColl") Is Nothing Then
                Session.Add(key & "EntColl", ColnEntVar)
            Else

                Session(key & "EntColl") = ColnEntVar

            End If


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores ColnEntVar from Session, or builds a fresh one through procInitEntVar when the
    ''' entry is absent. The DirectCast needs the stored value to be the Collection array that
    ''' AsgnEntColintoStorage writes.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim key As String
            key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(key & "EntColl") Is Nothing Then

                ColnEntVar = DirectCast(Session(key & "EntColl"), Collection())

            Else
                procInitEntVar()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores dsFlds under the screen id plus "Dsflds", the key that GetDsfldsFrmSession reads and
    ''' up-navigation clears.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim key As String
            key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(key & "Dsflds") Is Nothing Then
                Session.Add(key & "Dsflds", dsFlds)
            Else

                Session(key & "Dsflds") = dsFlds

            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub GetDsfldsFrmSession()
        Try
            Dim key As String
            key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When nothing is stored, dsFlds keeps its current value. This differs from
            ' GetEntColFrmStorage, which initializes a fresh collection.
            If Not Session(key & "Dsflds") Is Nothing Then

                dsFlds = DirectCast(Session(key & "Dsflds"), DataSet)

            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcRefreshSessions()

        Try


            ' The browser language takes precedence, and the branch default language is used only
            ' when evUsrBrwLang is missing.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The panel shows the server's current date, while tdBusDt shows the business date
            ' held in Session.
            sbDatePnl.InnerText = Now.Date


            FnRecModifyStatus(False)

            '---- Condition Added bcoz Orginal Screen Type is erased in page prerender event 

            StrScrType = Request.QueryString("SCRTYP")

        Catch ex As Exception
            Throw
        End Try

    End Sub

End Class
