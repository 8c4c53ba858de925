' Code-behind for a page that handles three toolbar actions (get draft, history, unauthorised),
' jumps to another screen from a typed code, and reads or changes named values in the ColnEntVar
' entity list. It also shows XML messages in a client-side dialog. HdnPageQryStrVal holds four
' pipe-delimited fields: menu or branch id, screen id, menu path and access rights.
' FnRetPageHdnVal picks one field by its 1-based position. The evOprtnTag entity value decides
' whether a toolbar action runs on this page or hands over to StrAddPageName by redirect. Messages
' are XML strings rooted at ERRMSG, and FnShowMsgPage turns them into a startup script.
#Region "Namespace"
Imports WELNONOFRW.FRW
Imports System.Xml
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.HtmlControls.HtmlInputHidden
Imports System.Web.UI.HtmlControls
#End Region
Partial Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page
#Region "Variables"
#End Region

#Region "Collection for Entity"
#End Region
#Region "Working Context"
#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' The branch is chosen by ToolTxt rather than by Action: "G", "H" and "U" are handled, and any
    ''' other value does nothing. The audit row is skipped when blnFrmShowMsg is True. No return
    ''' value is ever assigned.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            Dim StrBrnchCd As String
            ' With a hidden value of "B1|S7|Path|R", ReqQryStr is "S7", StrBrnchCd "B1", StrMPT
            ' "Path" and StrACR "R"; these go back out as SCR, MID, MPT and ACR.
            Dim ReqQryStr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrBrnchCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                ' In view mode ("V") the action is not run here. The letter is stored under the
                ' screen id plus "CALLED", the tag is set, both stores run, and the request is
                ' redirected to the add page.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add((ReqQryStr & "CALLED"), "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Redirect with False does not end the response, so the Exit Function that
                        ' follows is what stops this method going on to the non-view path.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                    Exit Function
                End If
                ' The tag is set to "G" before ProcGetDraftAction runs, and the two store calls
                ' run after it, so they see the result of the draft load.
                FnChangeColValues("evOprtnTag", "G")
                ProcGetDraftAction()
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                Exit Function
            End If

            If ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If


                ' Same pattern as the draft branch; only the action letter, the audit text and the
                ' procedure called differ.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add((ReqQryStr & "CALLED"), "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                    Exit Function
                Else
                    FnChangeColValues("evOprtnTag", "H")
                End If

                ProcGetHistoryAction()
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                Exit Function
            End If

            If ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If


                ' Same pattern again for unauthorised records, using "U".
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add((ReqQryStr & "CALLED"), "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrBrnchCd & "&SCR=" & ReqQryStr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                    Exit Function
                Else
                    FnChangeColValues("evOprtnTag", "U")
                End If
                ProcGetUnauthorised()
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                Exit Function
            End If
        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Upper-cases the typed code and asks objUIFunctions.FnGetItCommon to resolve it for the
    ''' current screen, user and job role. Nothing puts focus back on the text box. Otherwise the
    ''' target screen's details are placed in Session, and the screen is opened either in a new
    ''' window by startup script or by redirect.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrGetitVal As String = Request.Form("txtGetIt").ToUpper
            Dim CollGetInfo As New Collection
            CollGetInfo = objUIFunctions.FnGetItCommon(StrGetitVal, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(CollGetInfo) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the integer value of True in VB, so this tests a Boolean-style flag returned
            ' in the collection.
            If CollGetInfo("HasValues") = -1 Then
                ' The page's own hidden value is saved here and restored after navigation is set
                ' up, so the rendered page keeps its own menu and screen fields.
                Dim StrHdnPageQryStrVal As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = CollGetInfo("MnuId") + "|"
                HdnPageQryStrVal.Value += CollGetInfo("ScreenId") + "|"
                HdnPageQryStrVal.Value += CollGetInfo("MenuPath") + "|"
                HdnPageQryStrVal.Value += CollGetInfo("AccessRights")
                ' For a ScreenId of "S9" the key is "S9CALLED", and its value is acronym, screen
                ' type, mode and key fields joined by StrSeperator.
                Session(CollGetInfo("ScreenId") & "CALLED") = CollGetInfo("ScrAcronym") + StrSeperator
                Session(CollGetInfo("ScreenId") & "CALLED") += CollGetInfo("ScrType") + StrSeperator
                Session(CollGetInfo("ScreenId") & "CALLED") += CollGetInfo("Mode") + StrSeperator
                Session(CollGetInfo("ScreenId") & "CALLED") += CollGetInfo("KeyFields")
                Session(CollGetInfo("ScreenId") & "PrntTlBarAXN") = CollGetInfo("Mode")
                ' A new window is opened only when SplitLength is above 1 and the type is "EV" or
                ' "N"; only "EV" also sets evScrType. Every other case redirects.
                If CollGetInfo("SplitLength") > 1 Then
                    If UCase(CollGetInfo("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", CollGetInfo("PageType"))
                    ElseIf UCase(CollGetInfo("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", CollGetInfo("PageType"))
                    Else
                        Response.Redirect(CollGetInfo("PageType"), False)
                    End If
                Else
                    Response.Redirect(CollGetInfo("PageType"), False)
                End If
                HdnPageQryStrVal.Value = StrHdnPageQryStrVal
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Every entry whose NAME matches is changed, not just the first. A name that matches nothing
    ''' leaves the list unchanged. With Append, "AB" followed by "C" gives "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim intCnt As Integer
            For intCnt = 0 To UBound(ColnEntVar)
                If ColnEntVar(intCnt).Item("NAME") = ItemName Then
                    Dim objReturnVal As Object = ColnEntVar(intCnt).Item("INNERTEXT")
                    ' A VB Collection item cannot be replaced by key, so INNERTEXT is removed and
                    ' added again; the re-added item moves to the end of that collection's order.
                    ColnEntVar(intCnt).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intCnt).Add(objReturnVal + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches, and "" when ColnEntVar is
    ''' Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim intCnt As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For intCnt = 0 To UBound(ColnEntVar)
                    If ColnEntVar(intCnt).Item("NAME") = ItemName Then
                        Return ColnEntVar(intCnt).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

#Region "Message Related Function"
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim xDoc As New XmlDocument
        Dim xParent As XmlNode
        Dim nXmlNodeCount As Integer
        Try
            ' With no resolver, external DTDs and entities referenced by the XML are not fetched.
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(StrXML)
            xParent = xDoc.SelectSingleNode("ERRMSG")
            ' The root must be ERRMSG, or xParent is Nothing and this throws. Callers upper-case
            ' MsgType, as the message types are written.
            nXmlNodeCount = xParent.SelectNodes(MsgType).Count
            ' The result stays at its default False when there are no matches.
            If nXmlNodeCount > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnShowMsgPage passes tstatus, cancelStatus and StrClientScript, so BTNTYPE, DEFFOCUS and
    ''' DEFEVENT land in those in that order. A missing child element throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XChildnode As XmlElement
            XChildnode = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XChildnode.Item("BTNTYPE").InnerText
            StrDefFocus = XChildnode.Item("DEFFOCUS").InnerText
            StrDefEvent = XChildnode.Item("DEFEVENT").InnerText
            XChildnode = Nothing
        Catch
            Throw
        End Try
    End Function

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim xDoc As New XmlDocument
            Dim xParent As XmlNode
            Dim StrClientScript, tstatus, cancelStatus As String

            Dim strPopUpMsg As String
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(Me.StrRtnErrMsg)
            xParent = xDoc.SelectSingleNode("ERRMSG")
            ' A MSGBOXSET block in the message overrides the per-action defaults chosen below.
            If xParent.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xDoc, tstatus, cancelStatus, StrClientScript)
            Else
                Select Case Action
                    ' An Action not listed in any Case leaves the three strings as Nothing, and
                    ' they concatenate into the script as empty text.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        tstatus = "ok"
                        cancelStatus = "ok"
                        StrClientScript = "ok"
                    Case "C", "A", "E"
                        ' For save-type actions with business-rule exceptions, resource P038 text
                        ' is appended to MSGVALUE and the dialog becomes yes/no.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))

                            tstatus = "yesno"
                            cancelStatus = "yes"
                            StrClientScript = "no"
                        Else
                            tstatus = "ok"
                            cancelStatus = "ok"
                            StrClientScript = "ok"
                        End If
                    Case "CN"
                        ' A child page gets a yes/no dialog with the P039 text passed separately
                        ' as the pop-up message.
                        If blnHasChildPage Then
                            strPopUpMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            tstatus = "yesno"
                            cancelStatus = "yes"
                            StrClientScript = "yes"
                        Else
                            tstatus = "ok"
                            cancelStatus = "ok"
                            StrClientScript = "ok"
                        End If
                End Select

            End If
            ' VB's And does not short-circuit, so the message is parsed here for every Action. An
            ' "E" action with an empty MSGVALUE reloads through FnRetriveFromDs and shows no
            ' dialog.
            If Action = "E" And FnGetTagValue(Me.StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If

            Dim StrAlt As String = "<SCRIPT language='javascript'>FnDispMsg('" & Me.StrRtnErrMsg & "','','','" & tstatus & "', 'Alert',true,'" & cancelStatus & "','" & StrClientScript & "','" & strPopUpMsg & "');"

            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                Dim FnActn As String
                ' In VB a late-bound compare of an empty string with Nothing is True, so an empty
                ' ScrType also falls back to "Y" or "N" from blnHasChildPage.
                If Not (Me.ViewState("ScrType") = Nothing) Then
                    FnActn = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        FnActn = "Y"
                    Else
                        FnActn = "N"
                    End If
                End If

                HdnScrType.Value = Trim(FnActn)
                StrAlt = StrAlt & "FnAfterTBaction('" & Trim(FnActn) & "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                ' On validation messages the toolbar state is rolled back to the action saved in
                ' ViewState as PreTBAction, and the toolbar is rebuilt for the screen type.
                ToolTxt.Value = Me.ViewState("PreTBAction")
                Dim FnActn As String
                If Not (Me.ViewState("ScrType") = Nothing) Then
                    FnActn = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        FnActn = "Y"
                    Else
                        FnActn = "N"
                    End If
                End If
                HdnScrType.Value = Trim(FnActn)
                StrAlt = StrAlt & "objTB.Build('" & Trim(FnActn) & "');objTB.fnChangeTBBtn('" & Trim(FnActn) & "');"
            End If
            StrAlt += "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrAlt)
            ' The message is kept in ViewState so it survives the postback.
            Me.ViewState("StrRtnErrMsg") = Me.StrRtnErrMsg
        Catch
            Throw
        End Try

    End Function

    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xDoc As New XmlDocument
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(XMLStr)
            ' The first element with TagName gets MSGVALUE's current content plus value. Callers
            ' pass "MSGVALUE", so "X" and "Y" become "XY". Because InnerXml is set, markup in
            ' value is parsed, and a missing tag throws.
            Dim childnode As System.Xml.XmlElement = xDoc.GetElementsByTagName(TagName).Item(0)
            childnode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            FnSetTagValue = xDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xDoc As New XmlDocument
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(Str)
            Dim ElemList As XmlNodeList
            ElemList = xDoc.GetElementsByTagName(TagName)
            If ElemList.Count > 0 Then
                ' Takes the first element with that name anywhere in the document. InnerXml keeps
                ' any child markup, so the result is not plain text.
                Return ElemList(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''This Is The Common Function For Splitting The Hidden Value Of Page.
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        ' Positions start at 1. For "A|B|C|D", position 3 returns "C" and position 5 returns "".
        ' The ReDim is replaced by Split's result, and an empty Value yields "" at every position.
        Dim StrSpl() As String
        Try
            ReDim StrSpl(4)
            StrSpl = Split(Value, "|")
            If (StrSpl.Length >= ForMenuOrScreenOrPathOrRights) Then
                Return StrSpl(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Combines the session's UNQID with the screen id and key fields and returns objUIFunctions'
    ''' result unchanged; no return type is declared, so it comes back as Object.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim StrUnqId As String = Session("UNQID")
            Return objUIFunctions.FnGetUnAuthorizedId(StrUnqId, ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

End Class
