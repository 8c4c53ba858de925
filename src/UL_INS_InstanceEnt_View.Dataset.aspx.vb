' Moves the page's field values between its server controls and the shared DataSet dsFlds, which
' keeps one row per named table. FnInitDataset builds eight tables, each with a single empty row.
' FnAssignToDataset copies control values into row 0 of each table, and FnRetriveFromDs copies
' them back out, so all three must agree on every table and column name. Both copy methods create
' row 0 when a table turns out empty. Text in MULAccountDet goes through objEncoder in both
' directions, and checkbox and nominee-grid state go through helper calls. TBLOMTASK is not filled
' field by field; the whole dataset is handed to ProcClearOMTaskDS or FnGetOMTaskGroup instead.
Imports TTDateWeb
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports System.Web

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

#Region " Design Tool Generated Code "

#Region " Dataset Functions "


    ''' <summary>
    ''' Replaces dsFlds with a new dataset named DETAIL holding eight tables. Each table gets one
    ''' row before its columns are defined; columns added afterwards still apply to that row, whose
    ''' cells start as DBNull until FnAssignToDataset fills them. The function declares no return
    ''' type and has no Return, so callers receive Nothing.
    ''' </summary>
    Function FnInitDataset()
        Try
            dsFlds = New System.Data.DataSet()
            Dim dr As DataRow
            Dim dc As DataColumnCollection

            dsFlds.DataSetName = "DETAIL"
            ' FnAssignToDataset and FnRetriveFromDs look each table up by this exact string later.
            ' Changing a name here alone makes those lookups find no table, and the next member
            ' access throws.
            dsFlds.Tables.Add("INS_tInstEnt")
            dr = dsFlds.Tables("INS_tInstEnt").NewRow
            dsFlds.Tables("INS_tInstEnt").Rows.Add(dr)
            dc = dsFlds.Tables("INS_tInstEnt").Columns
            With dc
                ' Every field is stored as a string, dates and amounts such as InsExpDt and
                ' SumAssured included, so no parsing or format checking happens at this layer.
                .Add("DBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("DPrdID", System.Type.GetType("System.String"))
                .Add("PrdID", System.Type.GetType("System.String"))
                .Add("DAcctID", System.Type.GetType("System.String"))
                .Add("AcctID", System.Type.GetType("System.String"))
                .Add("InsExpDt", System.Type.GetType("System.String"))
                .Add("DCusID", System.Type.GetType("System.String"))
                .Add("CusID", System.Type.GetType("System.String"))
                .Add("AcctLName", System.Type.GetType("System.String"))
                .Add("RepAgent", System.Type.GetType("System.String"))
                .Add("DPolicyID", System.Type.GetType("System.String"))
                .Add("PolicyID", System.Type.GetType("System.String"))
                .Add("PolicyTypeID", System.Type.GetType("System.String"))
                .Add("PolicyNo", System.Type.GetType("System.String"))
                .Add("InsStDt", System.Type.GetType("System.String"))
                .Add("DurationYrs", System.Type.GetType("System.String"))
                .Add("PremFreq", System.Type.GetType("System.String"))
                .Add("SumAssured", System.Type.GetType("System.String"))
                .Add("PremAmount", System.Type.GetType("System.String"))
                .Add("DAgentID", System.Type.GetType("System.String"))
                .Add("AgentID", System.Type.GetType("System.String"))
                .Add("DDDCID", System.Type.GetType("System.String"))
                .Add("DDCID", System.Type.GetType("System.String"))
                .Add("AreaCd", System.Type.GetType("System.String"))
                .Add("Loantype", System.Type.GetType("System.String"))
                .Add("LoanAcctNo", System.Type.GetType("System.String"))
                .Add("AccountDet", System.Type.GetType("System.String"))
            End With
            ' TBLCONTROL holds page state rather than record fields: hidden-field values, the
            ' IfExist checkbox, and the nominee grid's XML, deleted rows and record count.
            dsFlds.Tables.Add("TBLCONTROL")
            dr = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
                .Add("CusAdd", System.Type.GetType("System.String"))
                .Add("HdnRead", System.Type.GetType("System.String"))
                .Add("NomAdd", System.Type.GetType("System.String"))
                .Add("NomRead", System.Type.GetType("System.String"))
                .Add("HdnBusnsDt", System.Type.GetType("System.String"))
                .Add("NomineeDetails_GrdXml", System.Type.GetType("System.String"))
                .Add("NomineeDetails_TotXml", System.Type.GetType("System.String"))
                .Add("NomineeDetails_DelRows", System.Type.GetType("System.String"))
                ' The only column that is not a string; FnRetriveFromDs reads it back with the
                ' "Int32" hint to match.
                .Add("NomineeDetails_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("IfExist", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("SAM_tAddDetl")
            dr = dsFlds.Tables("SAM_tAddDetl").NewRow
            dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            dc = dsFlds.Tables("SAM_tAddDetl").Columns
            With dc
                .Add("ADDRESS", System.Type.GetType("System.String"))
                .Add("NomineeAdd", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("SAM_tBrMst")
            dr = dsFlds.Tables("SAM_tBrMst").NewRow
            dsFlds.Tables("SAM_tBrMst").Rows.Add(dr)
            dc = dsFlds.Tables("SAM_tBrMst").Columns
            With dc
                .Add("BrId_SAM_tBrMst", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("DEP_tAcctNominLnk")
            dr = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
            dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(dr)
            dc = dsFlds.Tables("DEP_tAcctNominLnk").Columns
            With dc
                .Add("NominID", System.Type.GetType("System.String"))
                .Add("NominReln", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("DEP_tApplntNomneeDetl")
            dr = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
            dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(dr)
            dc = dsFlds.Tables("DEP_tApplntNomneeDetl").Columns
            With dc
                .Add("Title", System.Type.GetType("System.String"))
                .Add("Initial", System.Type.GetType("System.String"))
                .Add("ApplnLName", System.Type.GetType("System.String"))
            End With
            ' TBLCONTROLDEF carries four hidden-field values (HDN_HDU_PK_ID, HDN_URL,
            ' HdnDynTlBrChange, HDNDisableAll) through the round trip unchanged.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' Neither FnAssignToDataset nor FnRetriveFromDs reads or writes TBLOMTASK's seven
            ' columns directly; they only pass the whole dataset to ProcClearOMTaskDS and
            ' FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            dr = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch
            ' Rethrows the same exception with its stack intact, so the Try adds no handling. A
            ' failure partway leaves dsFlds holding only the tables added so far.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the current control values into row 0 of each table in dsFlds, so dsFlds must already
    ''' hold these tables, for example after FnInitDataset. If dsFlds is Nothing, the first lookup
    ''' throws. Only row 0 is written; any further rows stay as they were.
    ''' </summary>
    Function FnAssignToDataset()

        Try
            Dim drINS_tInstEnt As DataRow
            ' A row count cannot be negative, so this is an empty-table test. An empty table gets
            ' a fresh row; otherwise the existing first row is overwritten in place. The same
            ' pattern repeats for each table below.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(drINS_tInstEnt)
            Else
                drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").Rows(0)
            End If
            With drINS_tInstEnt
                .Item("DBrID") = DTXTBrID.Text
                .Item("BrID") = TXTBrID.Text
                .Item("DPrdID") = DTXTPrdID.Text
                .Item("PrdID") = TXTPrdID.Text
                .Item("DAcctID") = DTXTAcctID.Text
                .Item("AcctID") = TXTAcctID.Text
                .Item("InsExpDt") = VLBInsExpDt.Text
                .Item("DCusID") = DVLBCusID.Text
                .Item("CusID") = VLBCusID.Text
                .Item("AcctLName") = VLBAcctLName.Text
                ' FnRtnBlnValue turns the checkbox state into the stored value, and
                ' FnRetriveFromDs restores it with FnSetBlnValue, so the two helpers must use the
                ' same representation.
                .Item("RepAgent") = FnRtnBlnValue(CHKRepAgent)
                .Item("DPolicyID") = DVLBPolicyID.Text
                .Item("PolicyID") = VLBPolicyID.Text
                .Item("PolicyTypeID") = VLBPolicyTypeID.Text
                .Item("PolicyNo") = VLBPolicyNo.Text
                .Item("InsStDt") = VLBInsStDt.Text
                .Item("DurationYrs") = VLBDurationYrs.Text
                .Item("PremFreq") = VLBPremFreq.Text
                .Item("SumAssured") = VLBSumAssured.Text
                .Item("PremAmount") = VLBPremAmount.Text
                .Item("DAgentID") = DVLBAgentID.Text
                .Item("AgentID") = VLBAgentID.Text
                .Item("DDDCID") = DVLBDDCID.Text
                .Item("DDCID") = VLBDDCID.Text
                .Item("AreaCd") = VLBAreaCd.Text
                .Item("Loantype") = VLBLoantype.Text
                .Item("LoanAcctNo") = VLBLoanAcctNo.Text
                ' AccountDet is the only value passed through objEncoder.Encode. FnRetriveFromDs
                ' applies Decode to the same column, so the text shown after a round trip depends
                ' on that pair matching.
                .Item("AccountDet") = objEncoder.Encode(MULAccountDet.Text)
            End With

            Dim drTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            Else
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            End If
            With drTBLCONTROL
                ' HDNCusAdd and HDNNomAdd are written twice: here as CusAdd and NomAdd, and again
                ' below into SAM_tAddDetl as ADDRESS and NomineeAdd. After this method both copies
                ' hold the same value.
                .Item("CusAdd") = HDNCusAdd.Value
                .Item("HdnRead") = HDNHdnRead.Value
                .Item("NomAdd") = HDNNomAdd.Value
                .Item("NomRead") = HDNNomRead.Value
                .Item("HdnBusnsDt") = HDNHdnBusnsDt.Value
                ' The nominee grid's state is stored as three strings plus a record count taken
                ' from its GetGridXml, GetTotXml, GetDelRows and GetRecCnt members.
                ' FnRetriveFromDs assigns the same members back in the same pairing.
                .Item("NomineeDetails_GrdXml") = GRDNomineeDetails.GetGridXml
                .Item("NomineeDetails_TotXml") = GRDNomineeDetails.GetTotXml
                .Item("NomineeDetails_DelRows") = GRDNomineeDetails.GetDelRows
                ' The record count goes into the table's only Int32 column; the other values here
                ' are strings.
                .Item("NomineeDetails_GridRecCnt") = GRDNomineeDetails.GetRecCnt
                .Item("IfExist") = FnRtnBlnValue(CHKIfExist)
            End With

            Dim drSAM_tAddDetl As DataRow
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(drSAM_tAddDetl)
            Else
                drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").Rows(0)
            End If
            With drSAM_tAddDetl
                .Item("ADDRESS") = HDNCusAdd.Value
                .Item("NomineeAdd") = HDNNomAdd.Value
            End With

            Dim drSAM_tBrMst As DataRow
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(drSAM_tBrMst)
            Else
                drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").Rows(0)
            End If
            With drSAM_tBrMst
                ' Taken from its own text box, separate from the BrID column of INS_tInstEnt,
                ' which is filled from TXTBrID.
                .Item("BrId_SAM_tBrMst") = TXTBrId_SAM_tBrMst.Text
            End With

            Dim drAcctNominLnk As DataRow
            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                drAcctNominLnk = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(drAcctNominLnk)
            Else
                drAcctNominLnk = dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
            End If
            With drAcctNominLnk
                .Item("NominID") = TXTNominID.Text
                .Item("NominReln") = TXTNominReln.Text
            End With

            Dim drNomneeDetl As DataRow
            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                drNomneeDetl = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(drNomneeDetl)
            Else
                drNomneeDetl = dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
            End If
            With drNomneeDetl
                .Item("Title") = TXTTitle.Text
                .Item("Initial") = TXTInitial.Text
                .Item("ApplnLName") = TXTApplnLName.Text
            End With

            Dim drTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            Else
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            End If
            With drTBLCONTROLDEF
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            ' Unlike the other tables, no existing TBLOMTASK row is fetched and no column is set
            ' here. The code only makes sure one row exists before the dataset is passed on.
            Dim drTBLOMTASK As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ' Runs last, after every table has its row and values, so it receives the dataset with
            ' everything copied above.
            ProcClearOMTaskDS(dsFlds)

        Catch
            ' Rethrows unchanged. An exception partway leaves the earlier tables updated and the
            ' later ones holding their previous values.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Does the reverse of FnAssignToDataset: reads row 0 of each table back into the page controls
    ''' and fills the status-bar text. Where a table has no rows it adds an empty one so the reads
    ''' still find cells. Every cell goes through FnChkDBNull with a type hint before reaching a
    ''' control. Rows created by FnInitDataset or here start with DBNull in every column.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The four status-bar elements get their text from FnRtnColValue using these
            ' ev-prefixed keys, which are not columns of any table built in FnInitDataset.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim drINS_tInstEnt As DataRow
            ' A row added here is empty, so every control below receives whatever FnChkDBNull
            ' yields for DBNull.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(drINS_tInstEnt)
            Else
                drINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").Rows(0)
            End If
            With drINS_tInstEnt
                DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                DTXTAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
                TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
                VLBInsExpDt.Text = FnChkDBNull(.Item("InsExpDt"), "String")
                DVLBCusID.Text = FnChkDBNull(.Item("DCusID"), "String")
                VLBCusID.Text = FnChkDBNull(.Item("CusID"), "String")
                VLBAcctLName.Text = FnChkDBNull(.Item("AcctLName"), "String")
                FnSetBlnValue(CHKRepAgent, FnChkDBNull(.Item("RepAgent"), "String"))
                DVLBPolicyID.Text = FnChkDBNull(.Item("DPolicyID"), "String")
                VLBPolicyID.Text = FnChkDBNull(.Item("PolicyID"), "String")
                VLBPolicyTypeID.Text = FnChkDBNull(.Item("PolicyTypeID"), "String")
                VLBPolicyNo.Text = FnChkDBNull(.Item("PolicyNo"), "String")
                VLBInsStDt.Text = FnChkDBNull(.Item("InsStDt"), "String")
                VLBDurationYrs.Text = FnChkDBNull(.Item("DurationYrs"), "String")
                VLBPremFreq.Text = FnChkDBNull(.Item("PremFreq"), "String")
                VLBSumAssured.Text = FnChkDBNull(.Item("SumAssured"), "String")
                VLBPremAmount.Text = FnChkDBNull(.Item("PremAmount"), "String")
                DVLBAgentID.Text = FnChkDBNull(.Item("DAgentID"), "String")
                VLBAgentID.Text = FnChkDBNull(.Item("AgentID"), "String")
                DVLBDDCID.Text = FnChkDBNull(.Item("DDDCID"), "String")
                VLBDDCID.Text = FnChkDBNull(.Item("DDCID"), "String")
                VLBAreaCd.Text = FnChkDBNull(.Item("AreaCd"), "String")
                VLBLoantype.Text = FnChkDBNull(.Item("Loantype"), "String")
                VLBLoanAcctNo.Text = FnChkDBNull(.Item("LoanAcctNo"), "String")
                ' Decodes with the same objEncoder that FnAssignToDataset used to encode this
                ' column, so the box shows the text as it was entered.
                MULAccountDet.Text = objEncoder.Decode(FnChkDBNull(.Item("AccountDet"), "String"))
            End With

            Dim drTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            Else
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            End If
            With drTBLCONTROL
                ' CusAdd and NomAdd are set here but overwritten a few lines below by ADDRESS and
                ' NomineeAdd from SAM_tAddDetl. For example, CusAdd "A" with ADDRESS "B" leaves
                ' HDNCusAdd as "B". Swapping the order of these two blocks changes which source
                ' wins.
                HDNCusAdd.Value = FnChkDBNull(.Item("CusAdd"), "String")
                HDNHdnRead.Value = FnChkDBNull(.Item("HdnRead"), "String")
                HDNNomAdd.Value = FnChkDBNull(.Item("NomAdd"), "String")
                HDNNomRead.Value = FnChkDBNull(.Item("NomRead"), "String")
                HDNHdnBusnsDt.Value = FnChkDBNull(.Item("HdnBusnsDt"), "String")
                GRDNomineeDetails.GetGridXml = FnChkDBNull(.Item("NomineeDetails_GrdXml"), "String")
                GRDNomineeDetails.GetTotXml = FnChkDBNull(.Item("NomineeDetails_TotXml"), "String")
                GRDNomineeDetails.GetDelRows = FnChkDBNull(.Item("NomineeDetails_DelRows"), "String")
                ' Read with the "Int32" hint to match the one integer column, then assigned to the
                ' grid's GetRecCnt.
                GRDNomineeDetails.GetRecCnt = FnChkDBNull(.Item("NomineeDetails_GridRecCnt"), "Int32")
                FnSetBlnValue(CHKIfExist, FnChkDBNull(.Item("IfExist"), "String"))
            End With

            Dim drSAM_tAddDetl As DataRow
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(drSAM_tAddDetl)
            Else
                drSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").Rows(0)
            End If
            With drSAM_tAddDetl
                ' These are the last writes to HDNCusAdd and HDNNomAdd in this method, so the
                ' values from SAM_tAddDetl are the ones the page ends with.
                HDNCusAdd.Value = FnChkDBNull(.Item("ADDRESS"), "String")
                HDNNomAdd.Value = FnChkDBNull(.Item("NomineeAdd"), "String")
            End With

            Dim drSAM_tBrMst As DataRow
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(drSAM_tBrMst)
            Else
                drSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").Rows(0)
            End If
            With drSAM_tBrMst
                ' Fills the branch text box kept apart from TXTBrID, mirroring the separate column
                ' written in FnAssignToDataset.
                TXTBrId_SAM_tBrMst.Text = FnChkDBNull(.Item("BrId_SAM_tBrMst"), "String")
            End With

            Dim drAcctNominLnk As DataRow
            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                drAcctNominLnk = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(drAcctNominLnk)
            Else
                drAcctNominLnk = dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
            End If
            With drAcctNominLnk
                TXTNominID.Text = FnChkDBNull(.Item("NominID"), "String")
                TXTNominReln.Text = FnChkDBNull(.Item("NominReln"), "String")
            End With

            Dim drNomneeDetl As DataRow
            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                drNomneeDetl = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(drNomneeDetl)
            Else
                drNomneeDetl = dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
            End If
            With drNomneeDetl
                TXTTitle.Text = FnChkDBNull(.Item("Title"), "String")
                TXTInitial.Text = FnChkDBNull(.Item("Initial"), "String")
                TXTApplnLName.Text = FnChkDBNull(.Item("ApplnLName"), "String")
            End With

            Dim drTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            Else
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            End If
            With drTBLCONTROLDEF
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            ' As in FnAssignToDataset, TBLOMTASK only gets a row if it is empty. None of its
            ' values are copied to controls here; the whole dataset goes to FnGetOMTaskGroup.
            Dim drTBLOMTASK As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ' Runs after every other control has been filled from the dataset, so it sees the page
            ' in its restored state.
            FnGetOMTaskGroup(dsFlds)
        Catch
            ' Rethrows with the stack intact. A failure partway leaves some controls refilled and
            ' the rest holding their previous values.
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' The Try block holds no statements, so a call returns Nothing without touching any control.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
