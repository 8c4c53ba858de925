Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Collections.Generic
Imports System.Web.Configuration
Imports System.Runtime.CompilerServices
Partial Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

#Region "for site"
    ''' <summary>
    ''' Drives the page's toolbar actions for draft (G), history (H) and unauthorised (U) records,
    ''' handles the Get It jump to another screen, and formats the result messages this page shows.
    ''' Most methods read the pipe-separated HdnPageQryStrVal through FnRetPageHdnVal. The entity
    ''' values live in ColnEntVar, an array of collections with NAME and INNERTEXT items, which
    ''' FnRtnColValue reads and FnChangeColValues rewrites. Messages travel as XML with an ERRMSG
    ''' root in StrRtnErrMsg. FnShowMsgPage picks the box's buttons from that XML or from the action
    ''' code and registers a FnDispMsg startup script. In view mode ("V") a toolbar action is saved
    ''' to session and handed to StrAddPageName by redirect; in other modes it runs on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal [Action] As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try
            Dim StrHdnPageQryStrScrId As String
            Dim StrHdnPageQryStrScrNm As String
            Dim StrHdnPageQryStrScrMenuPath As String
            Dim StrHdnPgeQry As String

            ' The hidden value is read by 1-based position: 1 screen id, 2 screen name, 3 menu
            ' path, 4 the access value sent as ACR. For example "10|S1|Home|RW" gives "10", "S1",
            ' "Home" and "RW", and a missing position comes back as "".
            StrHdnPageQryStrScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            StrHdnPageQryStrScrNm = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            StrHdnPageQryStrScrMenuPath = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            StrHdnPgeQry = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            ' The trimmed ToolTxt value selects the branch; any value other than G, H or U leaves
            ' the method without doing anything.
            If Me.ToolTxt.Value.Trim = "G" Then
                ' The audit row is written only when the call does not come from the message flow,
                ' so showing a message does not log the action twice.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), _
                                                     "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), _
                                                     Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the action is recorded under the screen name plus "CALLED". The tag
                ' is changed before the collections and dsFlds go to storage and session, so the
                ' redirected page finds the new tag already stored.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrHdnPageQryStrScrNm & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    ' Both redirects build the same query string, and child pages also get
                    ' CHILD=YES. Passing False to Redirect does not end the response, so the Catch
                    ' below never sees a thread abort from it.
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Outside view mode the draft is fetched on this page, and its results are
                    ' saved only after ProcGetDraftAction has run.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf Me.ToolTxt.Value.Trim = "H" Then

                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), _
                                                     "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), _
                                                     Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' Same pattern as the draft branch, with tag and session value "H" and
                ' ProcGetHistoryAction.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrHdnPageQryStrScrNm & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf Me.ToolTxt.Value.Trim = "U" Then

                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), _
                                                     "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), _
                                                     Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                ' Same pattern again, with "U" and ProcGetUnauthorised.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrHdnPageQryStrScrNm & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(Me.StrAddPageName & "?ACR=" & StrHdnPgeQry & "&MID=" & StrHdnPageQryStrScrId & "&SCR=" & StrHdnPageQryStrScrNm & "&MPT=" & StrHdnPageQryStrScrMenuPath & "&SCRTYP=" & Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' A bare Throw passes the original exception and its stack trace on unchanged.
            Throw
        End Try
    End Function
    Private Function FnGetIt()

        Try
            Dim StrGetItValue As String
            ' The posted txtGetIt value is upper-cased before the lookup, so the lookup always
            ' receives capitals.
            StrGetItValue = Request.Form("txtGetIt").ToUpper
            Dim coColn As New Microsoft.VisualBasic.Collection

            ' The lookup gets the screen id (position 2), the user and the job role; Nothing means
            ' no screen was found, and focus goes back to the input box.
            coColn = objUIFunctions.FnGetItCommon(StrGetItValue, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))

            If IsNothing(coColn) Then
                SetFocus("txtGetIt")
                Exit Function
            Else
                Session.Item("BtnTriggered") = "btnGetIt"
                ' -1 is the numeric form of True in Visual Basic, so only a result flagged as
                ' having values leads to navigation.
                If coColn.Item("HasValues") = -1 Then
                    Dim StrHdnPgeQry As String
                    ' The current hidden value is kept, replaced by the target's four fields in
                    ' the same pipe order, and put back at the end of this block.
                    StrHdnPgeQry = Me.HdnPageQryStrVal.Value
                    Me.HdnPageQryStrVal.Value = coColn.Item("MnuId") + "|"
                    Me.HdnPageQryStrVal.Value += coColn.Item("ScreenId") + "|"
                    Me.HdnPageQryStrVal.Value += coColn.Item("MenuPath") + "|"
                    Me.HdnPageQryStrVal.Value += coColn.Item("AccessRights")

                    ' The target screen's session entry joins acronym, screen type, mode and key
                    ' fields with StrSeperator, in that order.
                    Session.Item(coColn.Item("ScreenId") & "CALLED") = coColn.Item("ScrAcronym") + Me.StrSeperator
                    Session.Item(coColn.Item("ScreenId") & "CALLED") += coColn.Item("ScrType") + Me.StrSeperator
                    Session.Item(coColn.Item("ScreenId") & "CALLED") += coColn.Item("Mode") + Me.StrSeperator
                    Session.Item(coColn.Item("ScreenId") & "CALLED") += coColn.Item("KeyFields")
                    Session.Item(coColn.Item("ScreenId") & "PrntTlBarAXN") = coColn.Item("Mode")


                    ' With more than one split part, EV and N screens open through a startup
                    ' script, and EV also sets evScrType; every other case redirects to PageType.
                    If coColn.Item("SplitLength") > 1 Then
                        'FOR EV SCREEN
                        If UCase(coColn.Item("ScrType")) = "EV" Then
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", coColn.Item("PageType"))
                        ElseIf UCase(coColn.Item("ScrType")) = "N" Then
                            RegisterStartupScript("OpenNewWindow", coColn.Item("PageType"))
                        Else
                            Response.Redirect(coColn.Item("PageType"), False)
                        End If
                    Else
                        Response.Redirect(coColn.Item("PageType"), False)
                    End If
                    Me.HdnPageQryStrVal.Value = StrHdnPgeQry
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Every entry whose NAME matches is updated, not just the first. A Collection item cannot be
    ''' assigned by key, so INNERTEXT is removed and added again.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim intLpCnt As Integer
            Dim intDsFldNo As Integer
            Dim StrItemValue As Object
            intDsFldNo = UBound(Me.ColnEntVar)
            For intLpCnt = 0 To intDsFldNo
                If Me.ColnEntVar(intLpCnt).Item("NAME") = ItemName Then
                    StrItemValue = Me.ColnEntVar(intLpCnt).Item("INNERTEXT")
                    Me.ColnEntVar(intLpCnt).Remove("INNERTEXT")
                    If Append = True Then
                        ' With Append the new text is joined to the old, for example "V" and "G"
                        ' give "VG".
                        Me.ColnEntVar(intLpCnt).Add(StrItemValue + ItemValue, "INNERTEXT")
                    Else
                        Me.ColnEntVar(intLpCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the first matching INNERTEXT, or "" when ColnEntVar is Nothing or no NAME matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim intLpCnt As Integer
            Dim intDsFldNo As Integer
            FnRtnColValue = ""
            If Not IsNothing(Me.ColnEntVar) Then
                intDsFldNo = UBound(Me.ColnEntVar)
                For intLpCnt = 0 To intDsFldNo
                    If Me.ColnEntVar(intLpCnt).Item("NAME") = ItemName Then
                        FnRtnColValue = Me.ColnEntVar(intLpCnt).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As System.Xml.XmlDocument
            Dim RtnMsgs As XmlNode
            Dim RtnCnt As Integer
            XDoc = New System.Xml.XmlDocument
            ' Setting XmlResolver to Nothing stops the load from fetching any external resource
            ' named in the XML.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            RtnMsgs = XDoc.SelectSingleNode("ERRMSG")
            ' Only elements named MsgType directly under the ERRMSG root are counted; the function
            ' stays False when there are none.
            RtnCnt = RtnMsgs.SelectNodes(MsgType).Count
            If RtnCnt > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Fills the three ByRef settings from ERRMSG/MSGBOXSET, whose BTNTYPE, DEFFOCUS and DEFEVENT
    ''' children must all exist.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, _
                                      ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XMDMsgBox As XmlElement
            XMDMsgBox = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XMDMsgBox.Item("BTNTYPE").InnerText
            StrDefFocus = XMDMsgBox.Item("DEFFOCUS").InnerText
            StrDefEvent = XMDMsgBox.Item("DEFEVENT").InnerText
            XMDMsgBox = Nothing
        Catch
            Throw
        End Try
    End Function
    Private Function FnShowMsgPage(ByVal [Action] As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrMsgFunction As String
            Dim StrScrType As String
            Dim StrDefFocus As String
            Dim StrDefEvent As String
            Dim StrBtnType As String
            Dim XDoc As System.Xml.XmlDocument
            Dim RtnMsgs As XmlNode
            XDoc = New System.Xml.XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Me.StrRtnErrMsg)
            RtnMsgs = XDoc.SelectSingleNode("ERRMSG")
            Dim ExpMsg As String
            ' Settings inside the message XML take precedence; the action code decides the buttons
            ' only when MSGBOXSET is absent.
            If RtnMsgs.SelectNodes("MSGBOXSET").Count > 0 Then
                Call FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                '---1.0.0.15
                Select Case [Action]
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        '---1.0.0.15
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A"
                        ' For C and A, business-rule exceptions turn the box into a yes/no
                        ' question: the P038 resource text is appended to MSGVALUE, with focus on
                        ' yes and no as the default event.
                        If FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            Me.StrRtnErrMsg = FnSetTagValue(Me.StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", Me.strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    Case "E"
                        If FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            Me.StrRtnErrMsg = FnSetTagValue(Me.StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", Me.strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    ' For CN on a page with a child page, the P039 text goes into ExpMsg, the last
                    ' FnDispMsg argument; every other action leaves ExpMsg unset.
                    Case "CN"
                        If Me.blnHasChildPage = True Then
                            ExpMsg = objTdll.FNReadResource("P039", Me.strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If

                End Select
            End If
            ' An E action with an empty MSGVALUE only refills the form from dsFlds and returns, so
            ' neither a script nor the ViewState copy is written. The check also runs when
            ' MSGBOXSET supplied the settings.
            If [Action] = "E" And FnGetTagValue(Me.StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function 'if no messages no need to display the message
            End If
            ' Each value is passed through JavaScriptStringEncode, so quotes in the message cannot
            ' break the single-quoted script arguments.
            StrMsgFunction = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(Me.StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrDefEvent) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(ExpMsg) & "');"

            ' After a toolbar action with Process messages, FnAfterTBaction receives the screen
            ' type. With Validations messages, ToolTxt goes back to the previous action and the
            ' toolbar is rebuilt for that type.
            If AfterTbAction = True And FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("Process")) = True Then
                ' With Option Strict Off, comparing to Nothing with = also treats an empty string
                ' as unset, so "" falls through to the Y/N choice made from blnHasChildPage.
                If Not Me.ViewState("ScrType") = Nothing Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    If Me.blnHasChildPage = True Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                Me.HdnScrType.Value = Trim(StrScrType)

                StrMsgFunction = StrMsgFunction & "FnAfterTBaction('" & Trim(StrScrType) & "');"
            ElseIf FnIsMsgTypeExist(Me.StrRtnErrMsg, UCase("Validations")) = True Then
                Me.ToolTxt.Value = Me.ViewState("PreTBAction")
                If Not Me.ViewState("ScrType") = Nothing Then
                    StrScrType = Me.ViewState("ScrType")
                Else
                    If Me.blnHasChildPage = True Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                End If
                Me.HdnScrType.Value = Trim(StrScrType)
                StrMsgFunction = StrMsgFunction & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
            End If

            StrMsgFunction = StrMsgFunction & "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrMsgFunction)
            ' The final message text, including any appended resource text, is kept in ViewState
            ' for the next postback.
            Me.ViewState("StrRtnErrMsg") = Me.StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first TagName element's inner XML to the current MSGVALUE text plus value, whatever
    ''' TagName is, and returns the whole document. For example "Saved." and " Check" give "Saved.
    ''' Check". Value is parsed as markup, not text.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            Dim ElmRootNode As System.Xml.XmlElement
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            ElmRootNode = XDoc.GetElementsByTagName(TagName).Item(0)
            ElmRootNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first TagName element anywhere in the document, or "" when none
    ''' exists.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            Dim NodeLst As XmlNodeList, NodeCnt As Integer
            NodeLst = XDoc.GetElementsByTagName(TagName)
            NodeCnt = NodeLst.Count
            If NodeCnt > 0 Then
                Return (NodeLst.Item(0).InnerXml)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            ' The four-element array is replaced by Split's result, so its size places no limit on
            ' the number of parts.
            Dim strArr(4) As String
            strArr = Split(Value, "|")
            'to handle access rights conditions
            If strArr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return strArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim UserId As String
            ' The user key comes from the UNQID session item, and the shared function's result is
            ' returned unchanged.
            UserId = Session.Item("UNQID")
            Return objUIFunctions.FnGetUnAuthorizedId(UserId, ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

End Class
