Imports System.Web.UI.WebControls
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Web
Imports System.web.UI
#Region " Class - UL_INS_InstanceEnt_View "
Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page
#Region "Class Level Declarations"

#End Region

#Region "Toolbar Actions"
    ''' <summary>
    ''' Handles the Get Draft ("G"), History ("H") and Get Unauthorised ("U") toolbar actions,
    ''' choosing the branch by the trimmed ToolTxt value. Each branch writes an audit entry, then
    ''' acts in one of two ways. In view mode (evOprtnTag "V") it saves state and redirects to
    ''' StrAddPageName. In any other mode it runs the matching Proc on this page. Any other ToolTxt
    ''' value does nothing.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            ' The hidden query value is pipe-separated. Positions 1 to 4 are read here and passed
            ' on as the MID, SCR, MPT and ACR query parameters. A missing position yields "".
            Dim StrMenuId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            Dim StrAccessRights As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            If Me.ToolTxt.Value.Trim = "G" Then
                ' Skipping the audit when blnFrmShowMsg is True keeps one user action from being
                ' audited twice when it is replayed after the message.
                If Not blnFrmShowMsg Then 'blnFrmShowMsg is true when user click "yes" link after the N160 message
                    ' The date argument is today's date formatted with Global_asax.DateFormat. The
                    ' last argument names the action being audited.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' A view-mode page does not load the draft itself. It records the mode letter
                ' under the screen id followed by "CALLED" and hands the work to the add page.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    ' Session.Add overwrites an existing item with the same key, so a repeated
                    ' click just replaces the stored letter.
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    ' The tag is changed before the collection is stored, so the stored copy
                    ' already carries "G" rather than "V".
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    ' Outside view mode the tag is set before ProcGetDraftAction runs. State is
                    ' stored only afterwards, so the saved copy includes what the action loaded.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            ElseIf Me.ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then 'blnFrmShowMsg is true when user click "yes" link after the N160 message
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' Same pattern as the draft branch, with "H" and ProcGetHistoryAction.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED",  "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            ElseIf Me.ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then 'blnFrmShowMsg is true when user click "yes" link after the N160 message
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' Same pattern again, with "U" and ProcGetUnauthorised.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If
            End If ' End G
        Catch
            Throw
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Jumps to another screen named in the posted txtGetIt box. FnGetItCommon resolves the
    ''' uppercased item, for this screen, user and job role, into a collection of menu details. If
    ''' it returns Nothing, focus goes back to the box and nothing else happens.
    ''' </summary>
    Private Function FnGetIt()
        Try

            ' The txtGetIt form field must be posted. If it is absent, Request.Form returns
            ' Nothing and ToUpper throws.
            Dim StrItem As String = Request.Form("txtGetIt").ToUpper()
            Dim ArrMenuDtls As Collection = New Collection()
            ArrMenuDtls = objUIFunctions.FnGetItCommon(StrItem, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ArrMenuDtls) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' Only a HasValues of -1 (True as an Integer) opens a screen. Any other value ends the
            ' function without navigating.
            If ArrMenuDtls("HasValues") = -1 Then
                ' The hidden value is rewritten to describe the target screen while the new page
                ' is opened, then restored at the end.
                Dim StrHoldQryStr As String = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = ArrMenuDtls("MnuId") + "|"
                Me.HdnPageQryStrVal.Value += ArrMenuDtls("ScreenId") + "|"
                Me.HdnPageQryStrVal.Value += ArrMenuDtls("MenuPath") + "|"
                Me.HdnPageQryStrVal.Value += ArrMenuDtls("AccessRights")
                ' The target screen's "CALLED" entry becomes acronym, screen type, mode and key
                ' fields, each followed by StrSeperator except the last. Its "PrntTlBarAXN" entry
                ' gets the mode alone.
                Session.Item(ArrMenuDtls("ScreenId") & "CALLED") = ArrMenuDtls("ScrAcronym") + StrSeperator

                Session.Item(ArrMenuDtls("ScreenId") & "CALLED") += ArrMenuDtls("ScrType") + StrSeperator
                Session.Item(ArrMenuDtls("ScreenId") & "CALLED") += ArrMenuDtls("Mode") + StrSeperator
                Session.Item(ArrMenuDtls("ScreenId") & "CALLED") += ArrMenuDtls("KeyFields")
                Session.Item(ArrMenuDtls("ScreenId") & "PrntTlBarAXN") = ArrMenuDtls("Mode")

                ' When SplitLength is 1 or less the code always redirects in this window, whatever
                ' ScrType is.
                If ArrMenuDtls("SplitLength") > 1 Then
                    Select Case UCase(ArrMenuDtls("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            ' For "EV" and "N" the PageType value is registered as startup script
                            ' text, not as a URL. "EV" also sets the session screen type.
                            RegisterStartupScript("OpenNewWindow", ArrMenuDtls("PageType"))
                        Case "N" 'For Normal screen it open as it is not popup.
                            RegisterStartupScript("OpenNewWindow", ArrMenuDtls("PageType"))
                        Case Else
                            Response.Redirect(ArrMenuDtls("PageType"), False)
                    End Select
                Else
                    Response.Redirect(ArrMenuDtls("PageType"), False)
                End If
                ' This line still runs after Response.Redirect because the redirects pass False
                ' and the request is not ended.
                Me.HdnPageQryStrVal.Value = StrHoldQryStr
            End If
        Catch
            Throw
        End Try
    End Function

#Region " Class - FnChangeColValues "
    ''' <summary>
    ''' Each entry of ColnEntVar is a Collection keyed "NAME" and "INNERTEXT". A Collection item
    ''' cannot be reassigned by key, so the old value is removed and a new one added under the same
    ''' key. The loop has no Exit For, so every entry with a matching name is updated. An unknown
    ''' name changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' Purpose : To Change collection values
        Dim NumberRow, LoopRow As Integer
        Dim StgText As Object
        Try
            ' Unlike FnRtnColValue, there is no Nothing check here, so UBound throws if ColnEntVar
            ' is not set.
            NumberRow = UBound(Me.ColnEntVar)
            For LoopRow = 0 To NumberRow
                If Me.ColnEntVar(LoopRow)("NAME") = ItemName Then
                    StgText = Me.ColnEntVar(LoopRow)("INNERTEXT")
                    Me.ColnEntVar(LoopRow).Remove("INNERTEXT")
                    If Append Then

                        ' With Append, the new text is joined after the old one. For example, "AB"
                        ' with "C" gives "ABC".
                        Me.ColnEntVar(LoopRow).Add(StgText + ItemValue, "INNERTEXT", Nothing, Nothing)

                    Else

                        Me.ColnEntVar(LoopRow).Add(ItemValue, "INNERTEXT")

                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to Return Value from Collection"
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when there is no
    ''' match or ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        'Purpose : To return a collection value
        Dim NumberRow, LoopRow As Integer
        Dim ReturnVal As String
        Try
            ReturnVal = ""
            If Not IsNothing(Me.ColnEntVar) Then
                NumberRow = UBound(Me.ColnEntVar)
                For LoopRow = 0 To NumberRow
                    If Me.ColnEntVar(LoopRow)("NAME") = ItemName Then
                        ReturnVal = Me.ColnEntVar(LoopRow)("INNERTEXT")
                        Exit For
                    End If
                Next

            End If
        Catch
            Throw
        End Try
        Return ReturnVal
    End Function
#End Region

    ''' <summary>
    ''' Parses the message XML and counts the children of the root ERRMSG element named MsgType. The
    ''' return value stays False when the count is 0. A root with another name leaves BackEnd as
    ''' Nothing, and the next line throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim BackEnd As System.Xml.XmlNode
        Dim LoopCnt As Integer
        Try
            Dim MsgXDoc As New System.Xml.XmlDocument
            MsgXDoc.LoadXml(StrXML)

            BackEnd = MsgXDoc.SelectSingleNode("ERRMSG")
            LoopCnt = BackEnd.SelectNodes(MsgType).Count

            If LoopCnt > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef strings.
    ''' FnShowMsgPage passes its button-type, cancel-action and no-action variables in that order. A
    ''' missing element makes Item return Nothing, and InnerText then throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim NDE As System.Xml.XmlElement
        Try
            NDE = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = NDE.Item("BTNTYPE").InnerText
            StrDefFocus = NDE.Item("DEFFOCUS").InnerText
            StrDefEvent = NDE.Item("DEFEVENT").InnerText
            NDE = Nothing
        Catch
            Throw
        End Try
    End Function


#Region "Functions for Show Error message "
    ''' <summary>
    ''' Shows the message held in StrRtnErrMsg. Button settings come from a MSGBOXSET node when the
    ''' message has one, and from the Action code otherwise. The message is then either rendered
    ''' through the client FnDispMsg call or replaced by reloading data. The message is also kept in
    ''' ViewState.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        'Purpose : This function is used for displaying the message
        ' ByVal Action =
        '               1.      F              -   Fo Reporting Message.
        '               2.      P              -   Process Message.
        '               4.      CN             -   Confirm
        Dim StrBtnNoAction, StrBtnCancelAction, StrBtnTypeAction As String
        Dim StrChildText As String
        Try


            Dim StrMsgDisp As String
            Dim ScrType As String
            Dim BackEnd As System.Xml.XmlNode
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            BackEnd = XDoc.SelectSingleNode("ERRMSG")
            ' Settings sent with the message always take precedence over the per-action defaults
            ' below.
            If BackEnd.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnTypeAction, StrBtnCancelAction, StrBtnNoAction)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"

                        StrBtnTypeAction = "ok"
                        StrBtnCancelAction = "ok"
                        StrBtnNoAction = "ok"
                    Case "C", "A", "E"
                        ' For Action "C", "A" or "E" with business-rule exceptions present,
                        ' resource P038 is appended to MSGVALUE and a yes/no prompt is used
                        ' instead of OK.
                        If FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnTypeAction = "yesno"
                            StrBtnCancelAction = "yes"
                            StrBtnNoAction = "no"
                        Else
                            StrBtnTypeAction = "ok"
                            StrBtnCancelAction = "ok"
                            StrBtnNoAction = "ok"
                        End If
                    ' An Action not listed in this Select leaves the three button strings as
                    ' Nothing. They then concatenate into the script as empty text.
                    Case "CN" 'To convert the confirmation message to process message if there is no child error message exists
                        If blnHasChildPage Then
                            ' P039 is passed as the child text. Both the cancel and no actions are
                            ' "yes" in this case.
                            StrChildText = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnTypeAction = "yesno"
                            StrBtnCancelAction = "yes"
                            StrBtnNoAction = "yes"
                        Else
                            StrBtnTypeAction = "ok"
                            StrBtnCancelAction = "ok"
                            StrBtnNoAction = "ok"
                        End If

                End Select
            End If
            ' And evaluates both sides, so FnGetTagValue parses the message for every Action. Only
            ' an "E" with an empty MSGVALUE skips the display and reloads from the dataset.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' FnDispMsg receives, in order: the message XML, two empty strings, the button
                ' type, 'Alert', true, the cancel action, the no action and the child text.
                StrMsgDisp = "<SCRIPT language='javascript'>FnDispMsg('" + Me.StrRtnErrMsg + "','','','" + StrBtnTypeAction + "', 'Alert',true,'" + StrBtnCancelAction + "','" + StrBtnNoAction + "','" + StrChildText + "');"

                ' A Process node is checked first. If both Process and Validations nodes exist,
                ' only the after-toolbar call is added.
                If AfterTbAction = True And (FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("Process"))) Then
                    'to assign the ScrType from ViewState
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = CType(ViewState("ScrType"), String)
                    ElseIf blnHasChildPage Then
                        ScrType = "Y"
                    Else : ScrType = "N"
                    End If

                    Me.HdnScrType.Value = Trim(ScrType)
                    StrMsgDisp = StrMsgDisp & "FnAfterTBaction('" & Trim(ScrType) & "');"

                ElseIf FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("Validations")) Then
                    ' Validation failures restore the toolbar action saved in PreTBAction before
                    ' the toolbar is rebuilt.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = CType(ViewState("ScrType"), String)
                    ElseIf blnHasChildPage Then
                        ScrType = "Y"
                    Else : ScrType = "N"
                    End If


                    Me.HdnScrType.Value = Trim(ScrType)
                    StrMsgDisp = StrMsgDisp & "objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
                End If
                StrMsgDisp = StrMsgDisp & "</SCRIPT>"

                ' Under the "ErrorMsg" key only the first registration in a request is emitted.
                RegisterStartupScript("ErrorMsg", StrMsgDisp)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
            Exit Function
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Class FnSetTagValue "
    ''' <summary>
    ''' Replaces the inner XML of the first TagName element with the current MSGVALUE text followed
    ''' by value. The prefix always comes from MSGVALUE, whatever TagName is. For example, "Rule
    ''' failed." plus " More." gives "Rule failed. More.". A missing tag leaves xe as Nothing and
    ''' throws. Because InnerXml is assigned, value must be well-formed XML text.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.LoadXml(XMLStr)
            Dim xe As XmlElement = CType(xmlDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            xe.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return xmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
#End Region


#Region " Class FnGetTagValue "
    ''' <summary>
    ''' GetElementsByTagName searches the whole document, so the first element with that name at any
    ''' depth is used. Its inner XML is returned, or "" when none exists.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.LoadXml(Str)
            Dim xNL As XmlNodeList = xmlDoc.GetElementsByTagName(TagName)
            If xNL.Count > 0 Then
                Return xNL(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Class FnRetPageHdnVal "
    ''' <summary>
    ''' Position is 1-based. For example, "M1|SCR|PTH|RW" with position 2 gives "SCR", while
    ''' position 5 gives "" because only four parts exist. Position 0 would index -1 and throw. The
    ''' four-element array declared first is replaced by the Split result.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim PageHdnValue(4) As String
            PageHdnValue = Split(Value, "|")

            If PageHdnValue.Length >= ForMenuOrScreenOrPathOrRights Then
                Return PageHdnValue(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If

        Catch
            Throw
        End Try

    End Function
#End Region

#Region "Function to get UnAuthorised ID"
    ''' <summary>
    ''' Passes the session's UNQID along with the screen id and key fields, and returns whatever
    ''' objUIFunctions.FnGetUnAuthorizedId returns.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim UnqSsnId As String = Session("UNQID")
            Return objUIFunctions.FnGetUnAuthorizedId(UnqSsnId, ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
#End Region
