' Builds the in-memory DataSet that this entry page exchanges with the back end, fills it from the
' page's controls, and sends a delete request from it. FnInitDataset creates a DataSet named
' DETAIL with eight single-row tables and their typed columns. FnAssignToDataset copies the
' current control values into row 0 of those tables. FnDeleteValues calls FnAssignToDataset,
' stamps an event time, sends the DataSet as XML to objOMan.FnDeleteFrmDB and reads the returned
' XML back into dsFlds. dsFlds, ColnEntVar and the message strings are class-level state shared by
' these methods, so FnInitDataset must have run on the current instance before either of the
' others.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

#Region "Page Variables"
#End Region

#Region " Class Level Declarations "
#End Region

#Region " Controls "
#End Region

#Region "User Functions"

    ''' <summary>
    ''' Returns element 0 of the array from objOMan.FnDeleteFrmDB and loads element 1 back into
    ''' ColnEntVar and dsFlds through FuncGetXMLString. After a call, the page's DataSet therefore
    ''' holds what the delete call sent back rather than what the user typed. An exception from any
    ''' step is rethrown, so FnExecuteTask is reached only when every earlier step succeeded.
    ''' </summary>
    Function FnDeleteValues() As String
        Dim DBDeleteArr() As String
        Try
            ' Refreshes dsFlds from the controls first, so the XML built below reflects the
            ' current form values.
            FnAssignToDataset()
            ' The value is the date formatted with Global_asax.DateFormat, then two spaces, then
            ' the TimeSpan text of the time of day, e.g. the formatted date followed by "
            ' 14:05:09.1234567". Now is read separately for each part.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' FuncSetXMLString serializes ColnEntVar and dsFlds into one XML string, with
            ' StrErrMsg passed along. blnAllowOverride is forwarded unchanged to the delete call.
            DBDeleteArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' Index 1 of the returned array is treated as the response XML, so an array shorter
            ' than two elements makes this line throw.
            objXmlMsg.FuncGetXMLString(DBDeleteArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = DBDeleteArr(0)
            ' Runs only after the response XML has been loaded into dsFlds, so it sees the values
            ' returned by the delete call.
            FnExecuteTask(False)
        Catch
            ' A bare Throw rethrows the original exception with its stack trace; nothing is
            ' cleaned up or added here, and the same pattern closes the other two methods.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces dsFlds with a fresh DataSet on each call, discarding any earlier values. Each table
    ''' gets one row added before its columns. Columns added afterwards give that existing row
    ''' DBNull, so row 0 exists but stays empty until FnAssignToDataset fills it. No return value is
    ''' assigned, so the function returns Nothing.
    ''' </summary>
    Function FnInitDataset()
        Dim drowTbl As DataRow
        Dim dColmn As DataColumnCollection
        Try
            dsFlds = New DataSet
            ' DataSetName becomes the root element name when the DataSet is written with its own
            ' XML methods.
            dsFlds.DataSetName = "DETAIL"
            ' Table and column names here must match the strings used in FnAssignToDataset
            ' exactly. A misspelt table name yields Nothing, and a misspelt column name makes the
            ' row indexer throw an ArgumentException.
            dsFlds.Tables.Add("INS_tInstEnt")
            drowTbl = dsFlds.Tables("INS_tInstEnt").NewRow
            dsFlds.Tables("INS_tInstEnt").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("INS_tInstEnt").Columns
            With dColmn
                .Add("DBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("DAcctID", Type.GetType("System.String"))
                .Add("AcctID", Type.GetType("System.String"))
                .Add("DCusBrID", Type.GetType("System.String"))
                .Add("CusBrID", Type.GetType("System.String"))
                .Add("DCusID", Type.GetType("System.String"))
                .Add("CusID", Type.GetType("System.String"))
                .Add("AcctLName", Type.GetType("System.String"))
                .Add("DPolicyID", Type.GetType("System.String"))
                .Add("PolicyID", Type.GetType("System.String"))
                .Add("PolicyTypeID", Type.GetType("System.String"))
                .Add("PolicyNo", Type.GetType("System.String"))
                .Add("InsStDt", Type.GetType("System.String"))
                ' DurationYrs, SumAssured and PremAmount are the only Double columns in this table
                ' and are fed from the NumericValue of their controls; every other column here
                ' holds text.
                .Add("DurationYrs", Type.GetType("System.Double"))
                .Add("InsExpDt", Type.GetType("System.String"))
                .Add("PremFreq", Type.GetType("System.String"))
                .Add("SumAssured", Type.GetType("System.Double"))
                .Add("PremAmount", Type.GetType("System.Double"))
                .Add("RepAgent", Type.GetType("System.String"))
                .Add("DAgentID", Type.GetType("System.String"))
                .Add("AgentID", Type.GetType("System.String"))
                .Add("DDDCID", Type.GetType("System.String"))
                .Add("DDCID", Type.GetType("System.String"))
                .Add("AreaCd", Type.GetType("System.String"))
                .Add("Loantype", Type.GetType("System.String"))
                .Add("LoanAcctNo", Type.GetType("System.String"))
                .Add("AccountDet", Type.GetType("System.String"))
            End With

            ' TBLCONTROL holds page state rather than record fields: hidden-field values, the
            ' nominee grid's XML, its deleted-row list and record count, and the IfExist flag.
            dsFlds.Tables.Add("TBLCONTROL")
            drowTbl = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("TBLCONTROL").Columns
            With dColmn
                .Add("CusAdd", Type.GetType("System.String"))
                .Add("HdnRead", Type.GetType("System.String"))
                .Add("NomAdd", Type.GetType("System.String"))
                .Add("NomRead", Type.GetType("System.String"))
                .Add("HdnBusnsDt", Type.GetType("System.String"))
                .Add("NomineeDetails_GrdXml", Type.GetType("System.String"))
                .Add("NomineeDetails_TotXml", Type.GetType("System.String"))
                .Add("NomineeDetails_DelRows", Type.GetType("System.String"))
                ' Int32, so the grid's record count is stored as a number, and the value assigned
                ' to it must convert to Int32.
                .Add("NomineeDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("IfExist", Type.GetType("System.String"))
            End With

            ' SAM_tAddDetl carries the same customer and nominee address hidden-field values that
            ' TBLCONTROL also stores under CusAdd and NomAdd.
            dsFlds.Tables.Add("SAM_tAddDetl")
            drowTbl = dsFlds.Tables("SAM_tAddDetl").NewRow
            dsFlds.Tables("SAM_tAddDetl").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("SAM_tAddDetl").Columns
            With dColmn
                .Add("ADDRESS", Type.GetType("System.String"))
                .Add("NomineeAdd", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("SAM_tBrMst")
            drowTbl = dsFlds.Tables("SAM_tBrMst").NewRow
            dsFlds.Tables("SAM_tBrMst").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("SAM_tBrMst").Columns
            With dColmn
                .Add("DBrId_SAM_tBrMst", Type.GetType("System.String"))
                .Add("BrId_SAM_tBrMst", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("DEP_tAcctNominLnk")
            drowTbl = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
            dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("DEP_tAcctNominLnk").Columns
            With dColmn
                .Add("DNominID", Type.GetType("System.String"))
                .Add("NominID", Type.GetType("System.String"))
                .Add("NominReln", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("DEP_tApplntNomneeDetl")
            drowTbl = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
            dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("DEP_tApplntNomneeDetl").Columns
            With dColmn
                .Add("Title", Type.GetType("System.String"))
                .Add("Initial", Type.GetType("System.String"))
                .Add("ApplnLName", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            drowTbl = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dColmn
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With


            ' TBLOMTASK gets its columns and one row here, but FnAssignToDataset writes no values
            ' into it; instead, the whole DataSet is handed to ProcClearOMTaskDS at the end of
            ' that method.
            dsFlds.Tables.Add("TBLOMTASK")
            drowTbl = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drowTbl)
            dColmn = dsFlds.Tables("TBLOMTASK").Columns
            With dColmn
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies control values into row 0 of each table created by FnInitDataset, overwriting earlier
    ''' values and leaving any rows beyond row 0 untouched. dsFlds must already exist, or the first
    ''' lookup throws a NullReferenceException. The function returns Nothing.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            ' Re-adds a blank row if the table has been emptied since FnInitDataset, so Rows(0)
            ' below cannot go out of range; the same guard repeats for every table.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                Dim drowINS_tInstEnt As DataRow
                drowINS_tInstEnt = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(drowINS_tInstEnt)
            End If
            With dsFlds.Tables("INS_tInstEnt").Rows(0)
                .Item("DBrID") = DTXTBrID.Text
                ' Each D-prefixed column is filled from the DTXT box, and each plain column
                ' from the TXT box of the same name.
                .Item("BrID") = TXTBrID.Text
                .Item("DPrdID") = DTXTPrdID.Text
                .Item("PrdID") = TXTPrdID.Text
                .Item("DAcctID") = DTXTAcctID.Text
                .Item("AcctID") = TXTAcctID.Text
                .Item("DCusBrID") = DTXTCusBrID.Text
                .Item("CusBrID") = TXTCusBrID.Text
                .Item("DCusID") = DTXTCusID.Text
                .Item("CusID") = TXTCusID.Text
                .Item("AcctLName") = LBLAcctLName.Text
                .Item("DPolicyID") = DTXTPolicyID.Text
                .Item("PolicyID") = TXTPolicyID.Text
                .Item("PolicyTypeID") = TXTPolicyTypeID.Text
                .Item("PolicyNo") = TXTPolicyNo.Text
                .Item("InsStDt") = TTDInsStDt.Text
                ' The NumericValue of each TTN control goes into a Double column, and a value that
                ' cannot convert to Double makes the assignment throw.
                .Item("DurationYrs") = TTNDurationYrs.NumericValue
                .Item("InsExpDt") = LBLInsExpDt.Text
                ' SelectedItem is Nothing when the list has no selection, so .Value then throws
                ' and the exception is rethrown; the same applies to CBOTitle further down.
                .Item("PremFreq") = CBOPremFreq.SelectedItem.Value
                .Item("SumAssured") = TTNSumAssured.NumericValue
                .Item("PremAmount") = TTNPremAmount.NumericValue
                ' The checkbox state is stored as whatever FnRtnBlnValue returns, converted to the
                ' String column; CHKIfExist is handled the same way below.
                .Item("RepAgent") = FnRtnBlnValue(CHKRepAgent)
                .Item("DAgentID") = DTXTAgentID.Text
                .Item("AgentID") = TXTAgentID.Text
                .Item("DDDCID") = DTXTDDCID.Text
                .Item("DDCID") = TXTDDCID.Text
                .Item("AreaCd") = TXTAreaCd.Text
                .Item("Loantype") = TXTLoantype.Text
                .Item("LoanAcctNo") = TXTLoanAcctNo.Text
                ' AccountDet is the only field passed through objEncoder.Encode before storage, so
                ' anything reading this column gets the encoded text, not the raw box contents.
                .Item("AccountDet") = objEncoder.Encode(MULAccountDet.Text)
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drowTBLCONTROL As DataRow
                drowTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("CusAdd") = HDNCusAdd.Value
                .Item("HdnRead") = HDNHdnRead.Value
                .Item("NomAdd") = HDNNomAdd.Value
                .Item("NomRead") = HDNNomRead.Value
                .Item("HdnBusnsDt") = HDNHdnBusnsDt.Value
                ' The nominee grid is stored as four parts: its grid XML, totals XML, deleted rows
                ' and record count.
                .Item("NomineeDetails_GrdXml") = GRDNomineeDetails.GetGridXml
                .Item("NomineeDetails_TotXml") = GRDNomineeDetails.GetTotXml
                .Item("NomineeDetails_DelRows") = GRDNomineeDetails.GetDelRows
                .Item("NomineeDetails_GridRecCnt") = GRDNomineeDetails.GetRecCnt
                .Item("IfExist") = FnRtnBlnValue(CHKIfExist)
            End With

            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                Dim drowSAM_tAddDetl As DataRow
                drowSAM_tAddDetl = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(drowSAM_tAddDetl)
            End If
            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                ' These are the same hidden-field values already written to CusAdd and NomAdd in
                ' TBLCONTROL, so both tables carry identical addresses.
                .Item("ADDRESS") = HDNCusAdd.Value
                .Item("NomineeAdd") = HDNNomAdd.Value
            End With

            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                Dim drowSAM_tBrMst As DataRow
                drowSAM_tBrMst = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(drowSAM_tBrMst)
            End If
            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                .Item("DBrId_SAM_tBrMst") = DTXTBrId_SAM_tBrMst.Text
                .Item("BrId_SAM_tBrMst") = TXTBrId_SAM_tBrMst.Text
            End With

            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                Dim drowDEP_tAcctNominLnk As DataRow
                drowDEP_tAcctNominLnk = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(drowDEP_tAcctNominLnk)
            End If
            With dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
                .Item("DNominID") = DTXTNominID.Text
                .Item("NominID") = TXTNominID.Text
                .Item("NominReln") = TXTNominReln.Text
            End With

            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                Dim drowDEP_tApplntNomneeDetl As DataRow
                drowDEP_tApplntNomneeDetl = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(drowDEP_tApplntNomneeDetl)
            End If
            With dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
                .Item("Title") = CBOTitle.SelectedItem.Value
                .Item("Initial") = TXTInitial.Text
                .Item("ApplnLName") = TXTApplnLName.Text
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drowTBLCONTROLDEF As DataRow
                drowTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            ' Only a row is ensured for TBLOMTASK; no column is set here.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drowTBLOMTASK As DataRow
                drowTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drowTBLOMTASK)
            End If

            ' Called last, after every table is sure to have a row, and given the whole DataSet
            ' rather than one table.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

#End Region

End Class
