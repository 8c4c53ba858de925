Imports System.Data
Partial Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Finds the top menu entry for the current user and role, builds its link and registers client
    ''' script that calls FnLinkUp with it. If the lookup returns no table or no rows, no script is
    ''' registered and the page stays as it is.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsMenuChk As DataSet = New DataSet
            ' The first argument joins the second hidden page value, the session user id and the
            ' time of day. The next arguments are the first hidden page value, the user id and the
            ' job role.
            dsMenuChk = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenuChk.Tables.Count > 0 AndAlso dsMenuChk.Tables(0).Rows.Count > 0 Then
                Dim drMenuChk As DataRow
                drMenuChk = dsMenuChk.Tables(0).Rows(0)
                Dim StrOld As String

                ' HdnPageQryStrVal is borrowed below so that FnRetPageHdnVal can read the menu
                ' row's fields by position. The original value is kept here and put back
                ' afterwards.
                StrOld = HdnPageQryStrVal.Value
                ' The fields are joined with "|" in the order MId, ScrId, MenuPath, AccessRights,
                ' so the reads below take positions 4, 1, 2 and 3 for ACR, MID, SCR and MPT.
                HdnPageQryStrVal.Value = FnChkDBNull(drMenuChk.Item("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuChk.Item("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuChk.Item("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuChk.Item("AccessRights"), "String")

                Dim strurl As String = FnChkDBNull(drMenuChk.Item("link"), "String")
                Dim strMnuType As String = FnChkDBNull(drMenuChk.Item("MnuType"), "String")

                ' A menu type of "M" uses the link unchanged. Any other type gets the access
                ' rights, menu id, screen id and menu path appended as a query string.
                If strMnuType = "M" Then
                    strurl = strurl
                Else
                    strurl = strurl + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Other methods read the menu and screen ids from this hidden value. Restoring it
                ' keeps them from seeing the closing menu's values.
                HdnPageQryStrVal.Value = StrOld
                drMenuChk = Nothing
                Dim strScript As String = "<SCRIPT language='javascript'>FnLinkUp('" + strurl + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves ColnEntVar in Session under the second hidden page value plus "EntColl". Keying by
    ''' that value lets several screens in one session keep separate collections. Both branches end
    ''' with the current collection stored under the key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strKey As String
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strKey + "EntColl") Is Nothing Then
                Session.Add((strKey + "EntColl"), ColnEntVar)
            Else
                Session(strKey + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reads back what AsgnEntColintoStorage saved under the same key. When nothing is stored,
    ''' procInitEntVar is called instead, so ColnEntVar is never left as it was before the call.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strKey As String
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strKey + "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strKey + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Keeps dsFlds in Session under the second hidden page value plus "Dsflds", the same
    ''' per-screen keying used for the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()

        Try
            Dim strKey As String
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strKey + "Dsflds") Is Nothing Then
                Session.Add((strKey + "Dsflds"), dsFlds)
            Else
                Session(strKey + "Dsflds") = dsFlds
            End If

        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' When no entry exists under the key, dsFlds keeps whatever value it already had. There is no
    ''' fallback initialisation, unlike GetEntColFrmStorage.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strKey As String
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strKey + "Dsflds") IsNot Nothing Then
                dsFlds = Session(strKey + "Dsflds")
            End If

        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes per-request values from Session and the query string. The browser language is used
    ''' first, and the branch default language when the browser language is missing.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            'Step1: To Initialise Language
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            'Step3: To get Business Date
            tdBusDt.InnerText = Session("evBusnsDt")

            'Step4: To get Server Date
            sbDatePnl.InnerText = Now.Date()

            'Step5: To update RecStatus
            FnRecModifyStatus(False)

            'Step6: To get Script Type
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills the page header. Positions 1 to 3 of the hidden value give the menu id, the screen id
    ''' and the menu path. The bank, branch, company, product, user and role come from Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Each toolbar action below follows the same pattern. A status other than "-1" shows the
    ''' message page with the current tool text. On "-1", values are reloaded and the tool text is
    ''' put in front of HdnDynTlBrChange; for example, "F" and "X" give "F#X". The ClrKeyFlds and
    ''' ClrNonKeyFlds flags tell ProcClearAction what to wipe.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim intStat
            intStat = FnSaveValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Draft, approval, reject and confirm all save with FnSaveValues and set both
                ' clear flags. They differ only in the message code passed to FnShowMsgPage: "F",
                ' "AP", "R" or "CN".
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGetHistoryAction()
        Try
            Dim intStat
            intStat = FnGetHistoryValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both flags are False so that a later ProcClearAction keeps the history record on
                ' screen. Focus then goes to txtGetIt.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGetDraftAction()
        Try
            Dim intStat
            intStat = FnGetDraftValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' Unlike history, the non-key fields are shown with the first argument True. No
                ' focus script is registered.
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGetUnauthorised()
        Try
            Dim intStat
            intStat = FnGetUnauthorised()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' An unauthorised record is shown with its key and sub-key controls disabled. Only
                ' the buttons are enabled.
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcApprovalAction()
        Try

            Dim intStat
            intStat = FnSaveValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If

        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRejectAction()
        Try
            Dim intStat
            intStat = FnSaveValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcConfirmAction()
        Try
            Dim intStat
            intStat = FnSaveValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Execute neither reloads from the dataset nor changes the toolbar string. On success it only
    ''' marks the error text as "-1" and shows the "E" message.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim intStat
            intStat = FnExecuteValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcPrintAction()
        Try
            Dim intStat
            intStat = FnPrintValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                Dim drFORMS As DataRow
                ' The report URL comes from the first row of TBLCONTROLDEF, so that table must
                ' hold at least one row when printing succeeds. ProcGenerateRpt then opens it in a
                ' new window.
                drFORMS = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drFORMS.Item("URL"))
                drFORMS = Nothing
                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Delete does not touch the clear flags, so a following ProcClearAction uses whatever values
    ''' the flags already held in ViewState.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim intStat
            intStat = FnDeleteValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Resets the page to an empty state. The parent frame is cleared only when this page is not a
    ''' child page. The status bar and the matching session columns are blanked, and both clear
    ''' flags are set.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the parent toolbar action stored for this screen, keyed by the second hidden
            ' page value.
            Session(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing

            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears only what the last action flagged. A flag that was never set compares as False, so
    ''' nothing is cleared for it.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()

                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If

                ' The check keeps a focus script registered earlier in the same request, for
                ' example by SetFocus("txtGetIt"), from being replaced.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()

                End If
            End If
            ' The dataset is cleared on every call, whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcEditAction()
        Try
            Dim intStat
            intStat = FnRetValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' When the record is marked modified ("Y"), "D|Y:" is inserted after the "#". For
                ' example, "E" and "X" give "E#D|Y:X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + "D|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' This runs after FnEnableBtnCtls, so with HDNDisableAll set to "Y" the buttons
                ' stay enabled while the data controls are locked.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAddAction()
        Try
            Dim intStat
            intStat = FnRetValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                ' The controls are cleared before FnRetriveFromDs so that the retrieved values are
                ' not wiped. Key fields survive a later clear, and non-key fields do not.
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMenuId As String
            Dim strScrId As String
            Dim strMenuPath As String
            Dim strAcesRights As String

            Dim intStat

            ' The four positions are read before FnRetValues runs, so the redirect uses the ids
            ' this page was opened with.
            strMenuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            strMenuPath = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strAcesRights = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            intStat = FnRetValues()
            If intStat <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ' DoLdCMenu records whether the open succeeded: "N" on failure here and "Y" on
                ' success below.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' Both collections are stored under the screen id sent as SCR, so the opened page can
            ' read them back with the Get methods under the same key.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' Passing False to Redirect does not end the response, so the page lifecycle
                ' continues after this call. Child pages add CHILD=YES to the query string.
                Response.Redirect(StrOpenPageName + "?ACR=" + strAcesRights + "&MID=" + strMenuId + "&SCR=" + strScrId + "&MPT=" + strMenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + strAcesRights + "&MID=" + strMenuId + "&SCR=" + strScrId + "&MPT=" + strMenuPath + "&SCRTYP=" + StrScrType, False)
            End If
        Catch

            Throw
        End Try
    End Sub
    Private Sub ProcViewPgOpenAction()
        Try
            ' "V" is set before the toolbar string is built at the next prefix step. The view
            ' shows the record read-only, with only the buttons enabled.
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strChangeToPreTB As String
            Dim strTBScrType As String
            ' An empty ScrType compares equal to Nothing in VB, so both a missing and an empty
            ' value fall back to "Y" or "N" depending on blnHasChildPage.
            If ViewState("ScrType") <> Nothing Then
                strTBScrType = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    strTBScrType = "Y"
                Else
                    strTBScrType = "N"
                End If

            End If
            HdnScrType.Value = Trim(strTBScrType)
            ' The same Y or N value is stored in HdnScrType and passed to both objTB calls, which
            ' rebuild the client toolbar.
            strChangeToPreTB = "<SCRIPT language='javascript'>objTB.Build('" + Trim(strTBScrType) + "');objTB.fnChangeTBBtn('" + Trim(strTBScrType) + "');</" + "SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strChangeToPreTB)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Registers a script under the key "focus", which ProcClearAction checks. The element id must
    ''' exist in the rendered page. Focus is skipped when the element is disabled.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusSrpt As String
            strFocusSrpt = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</" + "SCRIPT>"
            RegisterStartupScript("focus", strFocusSrpt)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' strTaskGroup is inserted unchanged as the script body. The two keys let a default task and a
    ''' regular task both be registered in the same request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strStartUpScript As String = "<SCRIPT language='javascript'>" + strTaskGroup + "</" + "SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strStartUpScript)
            Else
                RegisterStartupScript("DefaultOMTask", strStartUpScript)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks seven columns in every row of TBLOMTASK in place and keeps the rows themselves. An
    ''' empty table gives an upper bound of -1, so the loop does not run.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim rowcount As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim intRowCount As Integer
            For intRowCount = 0 To rowcount
                Dim drTask As DataRow
                drTask = dsFlds.Tables("TBLOMTASK").Rows(intRowCount)
                drTask.Item("CTLID") = ""
                drTask.Item("ENABLE") = ""
                drTask.Item("VISIBLE") = ""
                drTask.Item("READONLY") = ""
                drTask.Item("ROWHIDE") = ""
                drTask.Item("CLEARCTL") = ""
                drTask.Item("FOCUSTOCTRL") = ""
                drTask = Nothing
            Next


        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim strCtlPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
        Try
            Dim rowcount As Integer = DView.Count - 1
            Dim intRowCount As Integer
            Dim objNodeList As System.Xml.XmlNodeList
            Dim objNode As System.Xml.XmlNode
            Dim strsSrchSrc As String
            For intRowCount = 0 To rowcount
                ' Mid starts at the prefix length plus 2, dropping the prefix and one separator
                ' character. For example, prefix "S1" and name "S1_AreaCd" give "AreaCd".
                strsSrchSrc = "DETAIL/Table[PageCtlName='" + Mid(DView(intRowCount)("Name"), strCtlPrefix.Length + 2) + "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(strsSrchSrc)
                ' Rows whose name has no matching PageCtlName node are skipped. Otherwise, the
                ' first PageCtlCaption beside that node receives the row's Value.
                If Not IsNothing(objNode) Then
                    objNodeList = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    If objNodeList.Count > 0 Then
                        objNodeList.Item(0).InnerText = DView(intRowCount)("Value")
                    End If
                End If

            Next


        Catch
            Throw
        End Try
    End Sub
End Class
