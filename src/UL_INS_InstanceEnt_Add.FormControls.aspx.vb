' Moves data between the page's bound DataSet dsFlds and its form controls, and switches groups of
' controls on or off. FnRetriveFromDs reads the first row of each of several named tables in
' dsFlds and writes the values into text boxes, hidden fields, drop-downs, check boxes and the
' nominee grid; FnClearCtls and FnClearKeyCtls blank those controls again. The enable functions
' come in pairs, a ParentFrm version with an empty body and a version for this form, and they
' split the controls into general, button, key, sub-key and sub (find button) groups that callers
' toggle separately. Every method wraps its body in Try/Catch and rethrows any exception
' unchanged.
Imports System
Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Imports Microsoft.VisualBasic

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

#Region "Page Framework specific  Custom Functions"
    ' ##### BASIC FRAME WORK CONTROL FUNCTIONS #####     
    'This function fetches data from DB and fills in the form post redirect. Fetched DataSet is already bound to dsFlds
    Public Function FnRetriveFromDs()
        ' Status labels are filled first through FnRtnColValue, then each table is handled in turn
        ' with the same pattern. Each named table must exist in dsFlds: a missing name makes
        ' Tables(...) return Nothing, and the following Rows access throws, which the Catch
        ' rethrows.
        Try
            '---------- UL_INS_InstanceEnt_ADD.ascx ------------------
            sbRecStatus.InnerText = Me.FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = Me.FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = Me.FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = Me.FnRtnColValue("evModifiedDate")

            'tcmp;table entity INS_tInstEnt
            Dim drINS_tInstEnt As DataRow
            ' When the table is empty, a new blank row is added to dsFlds so that Rows(0) below
            ' always exists. Its columns hold DBNull, so every control then receives whatever
            ' FnChkDBNull yields for DBNull. The added row stays in the DataSet, so later code
            ' sees one row rather than zero.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(drINS_tInstEnt)
            End If
            drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").Rows(0)

            Me.DTXTBrID.Text = FnChkDBNull(drINS_tInstEnt("DBrID"), "String")
            Me.TXTBrID.Text = FnChkDBNull(drINS_tInstEnt("BrID"), "String")
            Me.DTXTPrdID.Text = FnChkDBNull(drINS_tInstEnt("DPrdID"), "String")
            Me.TXTPrdID.Text = FnChkDBNull(drINS_tInstEnt("PrdID"), "String")
            Me.DTXTAcctID.Text = FnChkDBNull(drINS_tInstEnt("DAcctID"), "String")
            Me.TXTAcctID.Text = FnChkDBNull(drINS_tInstEnt("AcctID"), "String")
            Me.DTXTCusBrID.Text = FnChkDBNull(drINS_tInstEnt("DCusBrID"), "String")
            Me.TXTCusBrID.Text = FnChkDBNull(drINS_tInstEnt("CusBrID"), "String")
            Me.DTXTCusID.Text = FnChkDBNull(drINS_tInstEnt("DCusID"), "String")
            Me.TXTCusID.Text = FnChkDBNull(drINS_tInstEnt("CusID"), "String")
            Me.LBLAcctLName.Text = FnChkDBNull(drINS_tInstEnt("AcctLName"), "String")
            Me.DTXTPolicyID.Text = FnChkDBNull(drINS_tInstEnt("DPolicyID"), "String")
            Me.TXTPolicyID.Text = FnChkDBNull(drINS_tInstEnt("PolicyID"), "String")
            Me.TXTPolicyTypeID.Text = FnChkDBNull(drINS_tInstEnt("PolicyTypeID"), "String")
            Me.TXTPolicyNo.Text = FnChkDBNull(drINS_tInstEnt("PolicyNo"), "String")
            Me.TTDInsStDt.Text = FnChkDBNull(drINS_tInstEnt("InsStDt"), "String")
            Me.TTNDurationYrs.Text = FnChkDBNull(drINS_tInstEnt("DurationYrs"), "Double")
            Me.LBLInsExpDt.Text = FnChkDBNull(drINS_tInstEnt("InsExpDt"), "String")
            ' ClearSelection comes first because a DropDownList may have only one selected item,
            ' and marking a new item without clearing the old one would leave two selected.
            Me.CBOPremFreq.ClearSelection()
            ' FindByValue returns Nothing when no item has the stored PremFreq value, so a value
            ' not in the list makes setting Selected throw, and the exception is rethrown to the
            ' caller.
            Me.CBOPremFreq.Items.FindByValue(FnChkDBNull(drINS_tInstEnt("PremFreq"), "String")).Selected = True
            Me.TTNSumAssured.Text = FnChkDBNull(drINS_tInstEnt("SumAssured"), "Double")
            Me.TTNPremAmount.Text = FnChkDBNull(drINS_tInstEnt("PremAmount"), "Double")
            FnSetBlnValue(Me.CHKRepAgent, FnChkDBNull(drINS_tInstEnt("RepAgent"), "String"))
            Me.DTXTAgentID.Text = FnChkDBNull(drINS_tInstEnt("DAgentID"), "String")
            Me.TXTAgentID.Text = FnChkDBNull(drINS_tInstEnt("AgentID"), "String")
            Me.DTXTDDCID.Text = FnChkDBNull(drINS_tInstEnt("DDDCID"), "String")
            Me.TXTDDCID.Text = FnChkDBNull(drINS_tInstEnt("DDCID"), "String")
            Me.TXTAreaCd.Text = FnChkDBNull(drINS_tInstEnt("AreaCd"), "String")
            Me.TXTLoantype.Text = FnChkDBNull(drINS_tInstEnt("Loantype"), "String")
            Me.TXTLoanAcctNo.Text = FnChkDBNull(drINS_tInstEnt("LoanAcctNo"), "String")
            ' AccountDet is passed through objEncoder.Decode before it is shown in the multi-line
            ' box, so the column holds the encoded form.
            Me.MULAccountDet.Text = objEncoder.Decode(FnChkDBNull(drINS_tInstEnt("AccountDet"), "String"))
            drINS_tInstEnt = Nothing
            'tcmp;table entity TBLCONTROL
            Dim drTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            ' TBLCONTROL supplies page state kept in hidden fields between requests rather than
            ' entity data.
            Me.HDNCusAdd.Value = FnChkDBNull(drTBLCONTROL("CusAdd"), "String")
            Me.HDNHdnRead.Value = FnChkDBNull(drTBLCONTROL("HdnRead"), "String")
            Me.HDNNomAdd.Value = FnChkDBNull(drTBLCONTROL("NomAdd"), "String")
            Me.HDNNomRead.Value = FnChkDBNull(drTBLCONTROL("NomRead"), "String")
            Me.HDNHdnBusnsDt.Value = FnChkDBNull(drTBLCONTROL("HdnBusnsDt"), "String")
            ' The nominee grid's state is restored from four TBLCONTROL columns: grid XML, totals
            ' XML, deleted rows and the record count, which is read as Int32.
            GRDNomineeDetails.GetGridXml = FnChkDBNull(drTBLCONTROL("NomineeDetails_GrdXml"), "String")
            GRDNomineeDetails.GetTotXml = FnChkDBNull(drTBLCONTROL("NomineeDetails_TotXml"), "String")
            GRDNomineeDetails.GetDelRows = FnChkDBNull(drTBLCONTROL("NomineeDetails_DelRows"), "String")
            GRDNomineeDetails.GetRecCnt = FnChkDBNull(drTBLCONTROL("NomineeDetails_GridRecCnt"), "Int32")
            FnSetBlnValue(Me.CHKIfExist, FnChkDBNull(drTBLCONTROL("IfExist"), "String"))
            drTBLCONTROL = Nothing
            'TCMPE;SAM_tAddDetl
            Dim drSAM_tAddDetl As DataRow
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(drSAM_tAddDetl)
            End If
            drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").Rows(0)
            ' HDNCusAdd and HDNNomAdd were already set from TBLCONTROL above; these lines
            ' overwrite them with the SAM_tAddDetl values, so the address table decides their
            ' final content. If SAM_tAddDetl had no row, the blank row added above replaces
            ' whatever TBLCONTROL supplied.
            Me.HDNCusAdd.Value = FnChkDBNull(drSAM_tAddDetl("ADDRESS"), "String")
            Me.HDNNomAdd.Value = FnChkDBNull(drSAM_tAddDetl("NomineeAdd"), "String")
            drSAM_tAddDetl = Nothing
            'TCMPE;SAM_tBrMst
            Dim drSAM_tBrMst As DataRow
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(drSAM_tBrMst)
            End If
            drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").Rows(0)
            Me.DTXTBrId_SAM_tBrMst.Text = FnChkDBNull(drSAM_tBrMst("DBrId_SAM_tBrMst"), "String")
            Me.TXTBrId_SAM_tBrMst.Text = FnChkDBNull(drSAM_tBrMst("BrId_SAM_tBrMst"), "String")
            drSAM_tBrMst = Nothing
            ' Same create-if-empty step as the other tables, with the new row declared inside the
            ' If block; the row that is read is fetched separately from Rows(0) below.
            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                Dim drDEP_tAcctNominLnk As DataRow = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(drDEP_tAcctNominLnk)
            End If
            Dim drAcctNominLnk As DataRow = dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
            Me.DTXTNominID.Text = FnChkDBNull(drAcctNominLnk("DNominID"), "String")
            Me.TXTNominID.Text = FnChkDBNull(drAcctNominLnk("NominID"), "String")
            Me.TXTNominReln.Text = FnChkDBNull(drAcctNominLnk("NominReln"), "String")
            drAcctNominLnk = Nothing
            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                Dim drDEP_tApplntNomneeDetl As DataRow = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(drDEP_tApplntNomneeDetl)
            End If
            Dim drApplntNomneeDetl As DataRow = dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
            Me.CBOTitle.ClearSelection()
            ' Title is selected the same way as PremFreq, so a stored value missing from
            ' CBOTitle's items throws.
            Me.CBOTitle.Items.FindByValue(FnChkDBNull(drApplntNomneeDetl("Title"), "String")).Selected = True
            Me.TXTInitial.Text = FnChkDBNull(drApplntNomneeDetl("Initial"), "String")
            Me.TXTApplnLName.Text = FnChkDBNull(drApplntNomneeDetl("ApplnLName"), "String")
            drApplntNomneeDetl = Nothing
            'TCMPE;TBLCONTROLDEF
            Dim drTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            Me.HDN_HDU_PK_ID.Value = FnChkDBNull(drTBLCONTROLDEF("HDU_PK_ID"), "String")
            Me.HDN_URL.Value = FnChkDBNull(drTBLCONTROLDEF("URL"), "String")
            Me.HdnDynTlBrChange.Value = FnChkDBNull(drTBLCONTROLDEF("DynTlBrChange"), "String")
            Me.HDNDisableAll.Value = FnChkDBNull(drTBLCONTROLDEF("DisableAll"), "String")
            drTBLCONTROLDEF = Nothing
            'TCMPE;TBLOMTASK
            Dim drTBLOMTASK As DataRow
            ' TBLOMTASK is only given a row if it has none; no control reads it here. The whole
            ' dsFlds, now holding at least one row in every table used above, is then passed to
            ' FnGetOMTaskGroup.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has an empty Try block, so calling it changes nothing; the ParentFrm functions below follow
    ''' the same shape.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    'This function clears all the form controls 
    Public Function FnClearCtls()
        ' Blanks the controls that FnRetriveFromDs fills, apart from the key ID boxes, which
        ' FnClearKeyCtls handles, and the status labels and HDNHdnBusnsDt, which are left as they
        ' are. HDNHdnMnuID is blanked here although FnRetriveFromDs does not fill it.
        Try
            '---------- UL_INS_InstanceEnt_ADD.ascx ------------------
            Me.HDNHdnMnuID.Value = ""
            Me.HDNCusAdd.Value = ""
            Me.HDNHdnRead.Value = ""
            Me.HDNNomAdd.Value = ""
            Me.HDNNomRead.Value = ""

            Me.DTXTCusBrID.Text = ""
            Me.TXTCusBrID.Text = ""
            Me.DTXTCusID.Text = ""
            Me.TXTCusID.Text = ""
            Me.LBLAcctLName.Text = ""
            Me.DTXTPolicyID.Text = ""
            Me.TXTPolicyID.Text = ""
            Me.TXTPolicyTypeID.Text = ""
            Me.TXTPolicyNo.Text = ""
            Me.TTDInsStDt.Text = ""
            Me.TTNDurationYrs.Text = ""
            Me.LBLInsExpDt.Text = ""
            ' With no item selected, a DropDownList renders its first item as the shown choice.
            Me.CBOPremFreq.ClearSelection()
            Me.TTNSumAssured.Text = ""
            Me.TTNPremAmount.Text = ""
            ' FnSetBlnValue receives False here, whereas FnRetriveFromDs passes it the string read
            ' from the row.
            FnSetBlnValue(Me.CHKRepAgent, False)
            Me.DTXTAgentID.Text = ""
            Me.TXTAgentID.Text = ""
            Me.DTXTDDCID.Text = ""
            Me.TXTDDCID.Text = ""
            Me.TXTAreaCd.Text = ""
            Me.TXTLoantype.Text = ""
            Me.TXTLoanAcctNo.Text = ""
            ' The empty string still goes through objEncoder.Decode, so the result is whatever the
            ' encoder returns for empty input.
            Me.MULAccountDet.Text = objEncoder.Decode("")
            ' The grid is reset through its own ClearGrid call rather than by blanking the XML
            ' properties set in FnRetriveFromDs.
            Me.GRDNomineeDetails.ClearGrid()
            FnSetBlnValue(Me.CHKIfExist, False)
            '-------------SAM_tBrMst---------------
            Me.DTXTBrId_SAM_tBrMst.Text = ""
            Me.TXTBrId_SAM_tBrMst.Text = ""
            '-------------DEP_tAcctNominLnk---------------
            Me.DTXTNominID.Text = ""
            Me.TXTNominID.Text = ""
            '-------------DEP_tApplntNomneeDetl---------------
            Me.CBOTitle.ClearSelection()
            Me.TXTInitial.Text = ""
            Me.TXTApplnLName.Text = ""
            Me.TXTNominReln.Text = ""
            '---------- TBLCONTROLDEF------------------
            Me.HDN_HDU_PK_ID.Value = ""
            Me.HDN_URL.Value = ""
            Me.HdnDynTlBrChange.Value = ""
            Me.HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only the account ID pair is blanked; the branch and product key boxes keep their values.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            Me.DTXTAcctID.Text = ""
            Me.TXTAcctID.Text = ""
        Catch
            Throw
        End Try
    End Function

    'This function sets the focus to the first control of the form
    Public Function FnFocusToFirstCtl()
        ' Both branches do the same thing: focus goes to TXTCusBrID only when that box is enabled,
        ' and when it is disabled no focus call is made at all.
        Try
            If IsChildPage Then
                If Me.TXTCusBrID.Enabled Then
                    SetFocus("TXTCusBrID")
                End If
            Else
                If Me.TXTCusBrID.Enabled Then
                    SetFocus("TXTCusBrID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    'This function used to disable the controls in a form
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        ' Server web controls are switched through Enabled, while the HTML controls (the ADD
        ' address buttons and btnAddToGRDNomineeDetails) use Disabled, hence the Not Enabled on
        ' those lines. The D-prefixed text boxes and the key boxes are not touched here; keys go
        ' through FnEnableKeyCtls.
        Try
            '---------- UL_INS_InstanceEnt_ADD.ascx ------------------

            'tcmp;table entity INS_tInstEnt
            Me.TXTCusBrID.Enabled = Enabled
            Me.TXTCusID.Enabled = Enabled
            Me.LBLAcctLName.Enabled = Enabled
            ' ADDADDRESS and ADDNomineeAdd are also set by FnEnableBtnCtls, so when both functions
            ' are called, whichever runs last decides their state.
            Me.ADDADDRESS.Disabled = Not Enabled
            Me.TXTPolicyID.Enabled = Enabled
            Me.TXTPolicyTypeID.Enabled = Enabled
            Me.TXTPolicyNo.Enabled = Enabled
            Me.TTDInsStDt.Enabled = Enabled
            Me.TTNDurationYrs.Enabled = Enabled
            Me.LBLInsExpDt.Enabled = Enabled
            Me.CBOPremFreq.Enabled = Enabled
            Me.TTNSumAssured.Enabled = Enabled
            Me.TTNPremAmount.Enabled = Enabled
            Me.CHKRepAgent.Enabled = Enabled
            Me.TXTAgentID.Enabled = Enabled
            Me.TXTDDCID.Enabled = Enabled
            Me.TXTAreaCd.Enabled = Enabled
            Me.TXTLoantype.Enabled = Enabled
            Me.TXTLoanAcctNo.Enabled = Enabled
            Me.MULAccountDet.Enabled = Enabled
            ' The grid and its add button are toggled together, so rows can only be added while
            ' the grid itself is enabled.
            Me.GRDNomineeDetails.Enabled = Enabled
            Me.btnAddToGRDNomineeDetails.Disabled = Not Enabled
            Me.CHKIfExist.Enabled = Enabled
            'TCMPE;SAM_tBrMst
            Me.TXTBrId_SAM_tBrMst.Enabled = Enabled
            'TCMPE;DEP_tAcctNominLnk
            Me.TXTNominID.Enabled = Enabled
            'TCMPE;DEP_tApplntNomneeDetl
            Me.CBOTitle.Enabled = Enabled
            Me.TXTInitial.Enabled = Enabled
            Me.TXTApplnLName.Enabled = Enabled
            Me.TXTNominReln.Enabled = Enabled
            Me.ADDNomineeAdd.Disabled = Not Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    'This function used to disable the buttons in a form
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        ' Sets only the two address buttons, the same two that FnEnableCtls sets; for example,
        ' FnEnableCtls(True) followed by FnEnableBtnCtls(False) leaves both buttons disabled.
        Try
            '---------- UL_INS_InstanceEnt_ADD.ascx ------------------
            Me.ADDADDRESS.Disabled = Not Enabled
            Me.ADDNomineeAdd.Disabled = Not Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles the three key boxes (branch, product, account) that identify the record, separately
    ''' from the other fields.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            'tcmpe;table entity INS_tInstEnt
            Me.TXTBrID.Enabled = Enabled
            Me.TXTPrdID.Enabled = Enabled
            Me.TXTAcctID.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Handles the find buttons next to the three key boxes. Each one gets its Disabled flag and a
    ''' matching CSS class: the old Class attribute is removed first, so exactly one value remains.
    ''' For example, Enabled = False sets Disabled to True and Class to "finddisabled".
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            Me.TTFTXTBrID.Disabled = Not (Enabled)
            Me.TTFTXTPrdID.Disabled = Not (Enabled)
            Me.TTFTXTAcctID.Disabled = Not (Enabled)
            Me.TTFTXTBrID.Attributes.Remove("Class")
            Me.TTFTXTPrdID.Attributes.Remove("Class")
            Me.TTFTXTAcctID.Attributes.Remove("Class")
            If Enabled Then
                Me.TTFTXTBrID.Attributes.Add("Class", "find")
                Me.TTFTXTPrdID.Attributes.Add("Class", "find")
                Me.TTFTXTAcctID.Attributes.Add("Class", "find")
            Else
                Me.TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    'This function used to disable the sub keys in a form
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        ' Applies the same Disabled flag and "find"/"finddisabled" class swap as
        ' FnEnableSubKeyCtls to the eight find buttons beside the non-key fields.
        Try
            '---------- UL_INS_InstanceEnt_ADD.ascx ------------------
            'TCMPE;TABLE ENTITY INS_tInstEnt
            Me.TTFTXTCusID.Disabled = Not (Enabled)
            Me.TTFTXTPolicyID.Disabled = Not (Enabled)
            Me.TTFTXTBrId_SAM_tBrMst.Disabled = Not (Enabled)
            Me.TTFTXTNominID.Disabled = Not (Enabled)
            Me.TTFTXTNominReln.Disabled = Not (Enabled)
            Me.TTFTXTAgentID.Disabled = Not (Enabled)
            Me.TTFTXTDDCID.Disabled = Not (Enabled)
            Me.TTFTXTCusBrID.Disabled = Not (Enabled)
            Me.TTFTXTCusID.Attributes.Remove("Class")
            Me.TTFTXTPolicyID.Attributes.Remove("Class")
            Me.TTFTXTBrId_SAM_tBrMst.Attributes.Remove("Class")
            Me.TTFTXTNominID.Attributes.Remove("Class")
            Me.TTFTXTNominReln.Attributes.Remove("Class")
            Me.TTFTXTAgentID.Attributes.Remove("Class")
            Me.TTFTXTDDCID.Attributes.Remove("Class")
            Me.TTFTXTCusBrID.Attributes.Remove("Class")
            If Enabled Then
                Me.TTFTXTCusID.Attributes.Add("Class", "find")
                Me.TTFTXTPolicyID.Attributes.Add("Class", "find")
                Me.TTFTXTBrId_SAM_tBrMst.Attributes.Add("Class", "find")
                Me.TTFTXTNominID.Attributes.Add("Class", "find")
                Me.TTFTXTNominReln.Attributes.Add("Class", "find")
                Me.TTFTXTAgentID.Attributes.Add("Class", "find")
                Me.TTFTXTDDCID.Attributes.Add("Class", "find")
                Me.TTFTXTCusBrID.Attributes.Add("Class", "find")
            Else
                Me.TTFTXTCusID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTPolicyID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTBrId_SAM_tBrMst.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTNominID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTNominReln.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTAgentID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTDDCID.Attributes.Add("Class", "finddisabled")
                Me.TTFTXTCusBrID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    ' ********* Function to assign XML value to Hidden Fields **********
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' Copies column CtlName from the first row of table TableName in dsFlds into the Hdnxml
        ' hidden field, but only when SetXml is True; with False it does nothing. The table must
        ' exist and hold at least one row, or the lookup throws and the Catch rethrows.
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
