' Drives the toolbar modes and menus of the insurance instance entity form: cancel, clear, edit,
' add, view, opening a linked page, child-menu XML and label captions. Edit, add and open first
' call FnRetValues and continue only when it returns "-1"; otherwise they show a message page for
' the current ToolTxt mode. The ViewState flags "ClrKeyFlds" and "ClrNonKeyFlds" are set by each
' mode and read later by ProcClearAction to decide which control groups to wipe. Browser behaviour
' is driven by startup scripts registered under fixed keys such as "focus", "OMTask" and
' "OpenReport". ASP.NET ignores a second script under the same key within one request.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Xml
Imports WELNONOFRW.FRW

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region "Procedures"

#Region "ProcCancelAction"

    ''' <summary>
    ''' Returns the form to its key-entry state, with an empty record, no status text, no child menu
    ''' and non-key fields hidden. Parent-frame controls are cleared only when this page is not
    ''' hosted as a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try

            If Not (IsChildPage) Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            ' The status-bar labels and their matching columns are blanked together, so a later
            ' read of these columns does not bring back the old record's status.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False
            ' Setting both flags makes the next ProcClearAction wipe key and non-key controls
            ' alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing

            ' The session key is the screen name, taken from field 2 of the hidden query-string
            ' value, with "PrntTlBarAXN" appended, so each screen keeps its own entry.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)

            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False)

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearAction"

    ''' <summary>
    ''' Clears only the control groups whose ViewState flag is True, as left by the last mode
    ''' action. FnClearDataset runs in every case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()

                If Not (IsChildPage) Then
                    FnClearParentFrmKeyCtls()
                End If

                ' A focus script registered earlier in this request, for example by SetFocus,
                ' takes precedence, so the first-key-control focus is requested only when none
                ' exists.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()

                If Not (IsChildPage) Then
                    FnClearParentFrmCtls()
                End If

                ' The same check applies to non-key focus, so at most one focus request comes from
                ' this method when nothing else has registered one.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If

            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcEditAction"

    ''' <summary>
    ''' Enters edit mode by loading the selected record into the controls and marking both control
    ''' groups to be kept on the next clear.
    ''' </summary>
    Private Sub ProcEditAction()
        Try

            Dim StrVnFlag As Object
            StrVnFlag = FnRetValues()
            ' StrVnFlag is an Object, so this comparison is late bound. Any result other than
            ' "-1", including an empty one, aborts the edit.
            If StrVnFlag <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()

            ' For a record whose modified status is "Y", "D|Y:" is inserted after the mode. For
            ' example, ToolTxt "M" and a previous value "abc" give "M#D|Y:abc", while other
            ' records give "M#abc".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y:" & HdnDynTlBrChange.Value

            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' With both flags False, a later ProcClearAction leaves the loaded record on screen.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)
            ' This runs after FnEnableBtnCtls, so when HDNDisableAll is "Y" the buttons stay
            ' usable while field and sub-controls are locked.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try


    End Sub
#End Region

#Region "ProcAddAction"

    ''' <summary>
    ''' Enters add mode. It clears the non-key controls before FnRetriveFromDs, so only what the
    ''' dataset supplies is shown.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim StrVnFlag As Object
            StrVnFlag = FnRetValues()
            If StrVnFlag <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            If Not (IsChildPage) Then
                FnClearParentFrmCtls()
            End If

            FnClearCtls()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            ' Key fields are kept on the next clear but non-key input is wiped, unlike edit mode,
            ' which keeps both.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try

    End Sub
#End Region

#Region "ProcMainPgOpenAction"

    ''' <summary>
    ''' Opens the page named by StrOpenPageName, passing the menu id, screen name, parent id and
    ''' tab, which are fields 1 to 4 of the hidden query-string value.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim MenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrPrntID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrPrntTab As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            Dim StrUpdationDtl As Object = FnRetValues()

            ' On failure "DoLdCMenu" is set to "N" and nothing is stored or redirected.
            If StrUpdationDtl <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' Entity columns and dataset fields are stored before the redirect so the target page
            ' can read them from storage and session.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            ' Redirect is called with False, so the current request is not ended and code after
            ' this method still runs. Child pages add CHILD=YES so the target knows it is hosted.
            If Me.IsChildPage Then
                Response.Redirect(StrOpenPageName & "?ACR=" & StrPrntTab & "&MID=" & MenuId & "&SCR=" & StrScrName & "&MPT=" & StrPrntID & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrPrntTab & "&MID=" & MenuId & "&SCR=" & StrScrName & "&MPT=" & StrPrntID & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcViewPgOpenAction"

    ''' <summary>
    ''' Shows the record read-only by forcing mode "V", rebuilding the toolbar for that mode and
    ''' loading data from the dataset.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try

            ToolTxt.Value = "V"

            FnChangeToPreTBAction()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value


            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' Field and sub-controls are disabled after being shown, while the buttons stay
            ' enabled.
            FnShowNonKeyFlds(True, False)

            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)

            ' The registered script focuses txtGetIt only if it is enabled. Because it uses the
            ' "focus" key, later clear calls in the same request skip their own focus requests.
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "FnChangeToPreTBAction"

    ''' <summary>
    ''' Chooses the toolbar screen type and emits a script that rebuilds the client toolbar with it.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try

            Dim strMsg As String
            Dim StrScrTyp As String

            ' The order of precedence is an explicit ViewState "ScrType", then "Y" when the page
            ' has child pages, and otherwise "N".
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                StrScrTyp = "Y"
            Else
                StrScrTyp = "N"
            End If

            ' The type is also kept in HdnScrType so later postbacks can read the same value the
            ' client toolbar was built with.
            HdnScrType.Value = Trim(StrScrTyp)

            strMsg = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrTyp) & "');" & _
                    "objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');</SCRIPT>"
            Me.RegisterStartupScript("ChangeToPreTBAction", strMsg)

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "SetFocus"
    ''' <summary>
    ''' Registers a script that focuses the element whose id is ctrl, skipping disabled elements.
    ''' The script calls document.getElementById without a null check, so ctrl must match a rendered
    ''' element id.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String = "<SCRIPT language='javascript'>" & _
                "if (document.getElementById('" & ctrl & "').disabled == false)" & _
                "{document.getElementById('" & ctrl & "').focus()};</SCRIPT>"

            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcRegStartOMTask"

    ''' <summary>
    ''' strTaskGroup is inserted verbatim as the script body. IsFromPB chooses between two keys, so
    ''' a default task and a regular task can both be emitted in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strMsg As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not (IsFromPB) Then
                Me.RegisterStartupScript("OMTask", strMsg)
            Else
                Me.RegisterStartupScript("DefaultOMTask", strMsg)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearOMTaskDS"

    ''' <summary>
    ''' Blanks seven control-action columns in every row of TBLOMTASK while keeping the rows. The
    ''' table must exist in dsFlds, and an empty table leaves the loop with nothing to do.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAsgnCaptn "

    ''' <summary>
    ''' Copies caption overrides from DView into the page XML, matching each row to a DETAIL/Table
    ''' node by control name.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
        Try
            Dim StrTemp As String
            Dim IntCnt As Integer
            Dim PathToNode As String
            Dim ChildStNode As XmlNodeList
            Dim TStNode As XmlNode
            With DView
                For IntCnt = 0 To .Count - 1
                    ' Mid is 1-based, so starting at the screen name's length plus 2 drops the
                    ' screen-name prefix and one separator. For example, with screen "ABC" the
                    ' name "ABC_BrID" becomes "BrID".
                    StrTemp = Mid(DView(IntCnt).Item("Name"), strScrName.Length + 2)
                    PathToNode = "DETAIL/Table[PageCtlName='" & StrTemp & "']/PageCtlName"
                    TStNode = xmlDoc.SelectSingleNode(PathToNode)
                    ' Rows with no matching node are skipped. When a node matches, only its first
                    ' PageCtlCaption is overwritten.
                    If Not IsNothing(TStNode) Then
                        ChildStNode = TStNode.ParentNode.SelectNodes("PageCtlCaption")
                        If ChildStNode.Count > 0 Then ChildStNode.Item(0).InnerText = DView(IntCnt).Item("Value")
                    End If
                Next
            End With
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcChildMenu "

    ''' <summary>
    ''' Builds the child-menu XML for the current mode from tables returned by ObjOmMgr and binds it
    ''' to Xml2, or hides Xml2 when there is nothing to show.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try

            Dim ObjDataSet As New DataSet

            Dim StrIndex As Integer
            Dim intCnt As Integer
            Dim StrMnuId As String

            Dim xmlMnu As XmlDocument = New XmlDocument
            Dim xmStr As String

            ' A MID on the query string overrides the menu id held in field 1 of the hidden value.
            If Request.QueryString("MID") <> "" Then
                StrMnuId = Request.QueryString("MID")
            Else
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, screen name, current date, two spaces and the
            ' time of day into a single string.
            ObjDataSet = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMnuId, Session("evJobRole"))

            ObjDataSet.DataSetName = "menubars"

            If ObjDataSet.Tables.Count > 0 Then
                ObjDataSet.Tables(0).TableName = "menus"
                ' A first column named "Exit" is treated as "no menu", and the control is hidden.
                If ObjDataSet.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            Dim ObjDtRelnChld As DataRelation

            ' An empty second table also hides the menu. Otherwise menus col 0 is linked to the
            ' first item table's col 0, and the relation is nested so GetXml writes items inside
            ' their menu.
            If ObjDataSet.Tables.Count > 1 Then
                If ObjDataSet.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    ObjDataSet.Tables(1).TableName = "items"
                    ObjDtRelnChld = New DataRelation("items", ObjDataSet.Tables(0).Columns(0), ObjDataSet.Tables(1).Columns(0), True)
                    ObjDataSet.Relations.Add(ObjDtRelnChld)
                    ObjDtRelnChld.Nested = True
                End If
            End If
            ' Each item table i is renamed "items" & i, which replaces the "items" name given
            ' above. Table i's col 1 is then linked to table i+1's col 0 and nested. With three
            ' tables this gives menus, items1 and items2, with items2 nested under items1.
            Dim cnt As Integer = ObjDataSet.Tables.Count - 1
            For StrIndex = 1 To cnt
                ObjDataSet.Tables(StrIndex).TableName = "items" & StrIndex
                If StrIndex + 1 <= ObjDataSet.Tables.Count - 1 Then
                    ObjDtRelnChld = New DataRelation("items" & StrIndex, ObjDataSet.Tables(StrIndex).Columns(1), ObjDataSet.Tables(StrIndex + 1).Columns(0), True)
                    ObjDataSet.Relations.Add(ObjDtRelnChld)
                    ObjDtRelnChld.Nested = True
                End If
            Next

            xmStr = ObjDataSet.GetXml

            ' The numbered element names are folded back to "items" so every nesting level uses
            ' the same tag. The closing ">" in each pattern prevents "<items1>" from matching
            ' "<items10>".
            If ObjDataSet.Tables.Count > 1 Then
                cnt = ObjDataSet.Tables.Count - 1
                For intCnt = 1 To cnt
                    xmStr = Replace(xmStr, "<items" & intCnt & ">", "<items>")
                    xmStr = Replace(xmStr, "</items" & intCnt & ">", "</items>")
                Next
            End If
            ' With no tables nothing is bound and the visibility of Xml2 is left unchanged.
            If ObjDataSet.Tables.Count > 0 Then
                xmlMnu.LoadXml(xmStr)
                Xml2.Document = xmlMnu
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcGenerateRpt"

    ''' <summary>
    ''' Opens a report in a popup window named "OpenReport", so repeated calls reuse the same
    ''' window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the path survives inside a single-quoted JavaScript
            ' string. For example, "a\b.pdf" becomes "a\\b.pdf".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrScript As String = "<script language='javascript'>" & _
            "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
            "</script>"
            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAsgnValToCaptn"

    ''' <summary>
    ''' Sets each label's caption by passing FnAsgnCaptn the xmlDoc, a default text, a control key
    ''' and the resource entry read for MenuId &amp; "_" &amp; that key in strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim MenuId As String
        Try

            MenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Insurance Instance Entity", "PGCaption", objTdll.FNReadResource(MenuId & "_PGCaption", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(MenuId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(MenuId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(MenuId & "_AcctID", strlang, "CAPTION"))
            LVLBCusID.Text = FnAsgnCaptn(xmlDoc, "Customer/Folio NO", "CusID", objTdll.FNReadResource(MenuId & "_CusID", strlang, "CAPTION"))
            LVLBAcctLName.Text = FnAsgnCaptn(xmlDoc, "Account Name", "AcctLName", objTdll.FNReadResource(MenuId & "_AcctLName", strlang, "CAPTION"))
            LVLBPolicyID.Text = FnAsgnCaptn(xmlDoc, "Policy ID", "PolicyID", objTdll.FNReadResource(MenuId & "_PolicyID", strlang, "CAPTION"))
            LVLBPolicyTypeID.Text = FnAsgnCaptn(xmlDoc, "Policy Type ID", "PolicyTypeID", objTdll.FNReadResource(MenuId & "_PolicyTypeID", strlang, "CAPTION"))
            LVLBPolicyNo.Text = FnAsgnCaptn(xmlDoc, "Policy No", "PolicyNo", objTdll.FNReadResource(MenuId & "_PolicyNo", strlang, "CAPTION"))
            LVLBSumAssured.Text = FnAsgnCaptn(xmlDoc, "Sum Assured", "SumAssured", objTdll.FNReadResource(MenuId & "_SumAssured", strlang, "CAPTION"))
            LVLBDurationYrs.Text = FnAsgnCaptn(xmlDoc, "Duration in Years", "DurationYrs", objTdll.FNReadResource(MenuId & "_DurationYrs", strlang, "CAPTION"))
            LVLBPremFreq.Text = FnAsgnCaptn(xmlDoc, "Premium Frequency", "PremFreq", objTdll.FNReadResource(MenuId & "_PremFreq", strlang, "CAPTION"))
            LVLBPremAmount.Text = FnAsgnCaptn(xmlDoc, "Premium Amount", "PremAmount", objTdll.FNReadResource(MenuId & "_PremAmount", strlang, "CAPTION"))
            LVLBInsStDt.Text = FnAsgnCaptn(xmlDoc, "Insurance Start Date", "InsStDt", objTdll.FNReadResource(MenuId & "_InsStDt", strlang, "CAPTION"))
            LVLBInsExpDt.Text = FnAsgnCaptn(xmlDoc, "Insurance Expiry Date", "InsExpDt", objTdll.FNReadResource(MenuId & "_InsExpDt", strlang, "CAPTION"))
            LADDADDRESS.Text = FnAsgnCaptn(xmlDoc, "Address", "ADDRESS", objTdll.FNReadResource(MenuId & "_ADDRESS", strlang, "CAPTION"))
            LCHKIfExist.Text = FnAsgnCaptn(xmlDoc, "If Nominee Exist", "IfExist", objTdll.FNReadResource(MenuId & "_IfExist", strlang, "CAPTION"))
            LTXTBrId_SAM_tBrMst.Text = FnAsgnCaptn(xmlDoc, "Nominee Branch ID", "BrId_SAM_tBrMst", objTdll.FNReadResource(MenuId & "_BrId_SAM_tBrMst", strlang, "CAPTION"))
            LTXTNominID.Text = FnAsgnCaptn(xmlDoc, "Nominee ID", "NominID", objTdll.FNReadResource(MenuId & "_NominID", strlang, "CAPTION"))
            LTXTTitle.Text = FnAsgnCaptn(xmlDoc, "Title", "Title", objTdll.FNReadResource(MenuId & "_Title", strlang, "CAPTION"))
            LTXTInitial.Text = FnAsgnCaptn(xmlDoc, "Initial", "Initial", objTdll.FNReadResource(MenuId & "_Initial", strlang, "CAPTION"))
            LTXTApplnLName.Text = FnAsgnCaptn(xmlDoc, "Nominee Name", "ApplnLName", objTdll.FNReadResource(MenuId & "_ApplnLName", strlang, "CAPTION"))
            LTXTNominReln.Text = FnAsgnCaptn(xmlDoc, "Nominee Relationship", "NominReln", objTdll.FNReadResource(MenuId & "_NominReln", strlang, "CAPTION"))
            LVLBAgentID.Text = FnAsgnCaptn(xmlDoc, "Agent ID", "AgentID", objTdll.FNReadResource(MenuId & "_AgentID", strlang, "CAPTION"))
            LVLBDDCID.Text = FnAsgnCaptn(xmlDoc, "DDC ID", "DDCID", objTdll.FNReadResource(MenuId & "_DDCID", strlang, "CAPTION"))
            LADDNomineeAdd.Text = FnAsgnCaptn(xmlDoc, "Nominee Address", "NomineeAdd", objTdll.FNReadResource(MenuId & "_NomineeAdd", strlang, "CAPTION"))
            LVLBLoantype.Text = FnAsgnCaptn(xmlDoc, "Loan Type", "Loantype", objTdll.FNReadResource(MenuId & "_Loantype", strlang, "CAPTION"))
            LVLBLoanAcctNo.Text = FnAsgnCaptn(xmlDoc, "Loan Account No", "LoanAcctNo", objTdll.FNReadResource(MenuId & "_LoanAcctNo", strlang, "CAPTION"))
            LMULAccountDet.Text = FnAsgnCaptn(xmlDoc, "Asset Details", "AccountDet", objTdll.FNReadResource(MenuId & "_AccountDet", strlang, "CAPTION"))
            LVLBAreaCd.Text = FnAsgnCaptn(xmlDoc, "Area Code", "AreaCd", objTdll.FNReadResource(MenuId & "_AreaCd", strlang, "CAPTION"))
            LCHKRepAgent.Text = FnAsgnCaptn(xmlDoc, "IS Zalveno Agent", "RepAgent", objTdll.FNReadResource(MenuId & "_RepAgent", strlang, "CAPTION"))
            ' These four captions head the field groups, not individual fields, but they are
            ' resolved the same way.
            LTXTGN_AccountDetails.Text = FnAsgnCaptn(xmlDoc, "AccountDetails", "AccountDetails", objTdll.FNReadResource(MenuId & "_AccountDetails", strlang, "CAPTION"))
            LTXTGN_PolicyDetails.Text = FnAsgnCaptn(xmlDoc, "PolicyDetails", "PolicyDetails", objTdll.FNReadResource(MenuId & "_PolicyDetails", strlang, "CAPTION"))
            LTXTGN_LoanDetails.Text = FnAsgnCaptn(xmlDoc, "LoanDetails", "LoanDetails", objTdll.FNReadResource(MenuId & "_LoanDetails", strlang, "CAPTION"))
            LTXTGN_NomineeDetails.Text = FnAsgnCaptn(xmlDoc, "NomineeDetails", "NomineeDetails", objTdll.FNReadResource(MenuId & "_NomineeDetails", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub
#End Region

#End Region

End Class
