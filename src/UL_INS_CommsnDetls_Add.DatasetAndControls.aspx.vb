Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page

#Region " Dataset Functions "
    ''' <summary>
    ''' The DETAIL dataset, one row a table: the commission (INS_tCommsnDetls, with the policy's details
    ''' read from its instance entry), TBLCONTROL with the GrdCommsn grid's rows, TBLCONTROLDEF and TBLOMTASK.
    ''' </summary>
    Function FnInitDataset()
        ' FnAssignToDataset writes the form into dsFlds and FnRetriveFromDs reads it back. Both
        ' reach each table through FnRow, which expects the table names created here to exist.
        dsFlds = New DataSet("DETAIL")
        FnAddTable("INS_tCommsnDetls", "DBrID", "BrID", "DPrdID", "PrdID", "DAcctID", "AcctID", "BusnsDt", "CommAmt", "Remarks", "PolicyNo", "PolicyDescr",
                   "SumAssured", "PremAmount", "PremFreq", "LstPremDt", "LstPremAmt", "DInsCmpID", "InsCmpID", "ChqNo", "ChqDt", "DisbToBr", "DisbDt")
        FnAddTable("TBLCONTROL", "BusnsDate", "NewOprBDate", "OprBrID", "GrdCommsn_GrdXml", "GrdCommsn_TotXml", "GrdCommsn_DelRows")
        ' The record count is the only column not typed String. FnClearDataset writes 0 to it, and
        ' FnRetriveFromDs reads it with "Int32" instead of "String".
        dsFlds.Tables("TBLCONTROL").Columns.Add("GrdCommsn_GridRecCnt", GetType(Int32))
        FnAddTable("TBLCONTROLDEF", "HDU_PK_ID", "URL", "DynTlBrChange", "DisableAll")
        FnAddTable("TBLOMTASK", "CTLID", "ENABLE", "VISIBLE", "READONLY", "ROWHIDE", "CLEARCTL", "FOCUSTOCTRL")
    End Function

    ''' <summary>
    ''' Each name in ArrColumns becomes a String column, then one blank row is added. With no column
    ''' names, the table still gets that row. A name already in dsFlds makes Tables.Add throw, so
    ''' this runs once per table.
    ''' </summary>
    Private Sub FnAddTable(ByVal StrTable As String, ByVal ParamArray ArrColumns() As String)
        Dim dtTable As DataTable = dsFlds.Tables.Add(StrTable)
        For Each StrColumn As String In ArrColumns
            dtTable.Columns.Add(StrColumn, GetType(String))
        Next
        dtTable.Rows.Add(dtTable.NewRow)
    End Sub

    ''' <summary>
    ''' A table whose rows were removed gets a fresh blank row, so callers can always write row 0 by
    ''' column name. An unknown table name yields Nothing from Tables and then throws on Rows.
    ''' </summary>
    Private Function FnRow(ByVal StrTable As String) As DataRow
        If dsFlds.Tables(StrTable).Rows.Count <= 0 Then dsFlds.Tables(StrTable).Rows.Add(dsFlds.Tables(StrTable).NewRow)
        Return dsFlds.Tables(StrTable).Rows(0)
    End Function

    ''' <summary>
    ''' Copies the controls into row 0 of each table, column for column, in the layout that
    ''' FnRetriveFromDs reads back into the same controls.
    ''' </summary>
    Function FnAssignToDataset()
        With FnRow("INS_tCommsnDetls")
            .Item("DBrID") = DTXTBrID.Text
            .Item("BrID") = TXTBrID.Text
            .Item("DPrdID") = DTXTPrdID.Text
            .Item("PrdID") = TXTPrdID.Text
            .Item("DAcctID") = DTXTAcctID.Text
            .Item("AcctID") = TXTAcctID.Text
            .Item("BusnsDt") = TTDBusnsDt.Text
            ' Numeric boxes are stored by NumericValue but restored through Text in
            ' FnRetriveFromDs, so what is saved here must read back as that box's text.
            .Item("CommAmt") = TTNCommAmt.NumericValue
            ' Remarks are stored encoded and FnRetriveFromDs decodes them. Both sides need
            ' objEncoder for the text to come back unchanged.
            .Item("Remarks") = objEncoder.Encode(MULRemarks.Text)
            .Item("PolicyNo") = LBLPolicyNo.Text
            .Item("PolicyDescr") = LBLPolicyDescr.Text
            .Item("SumAssured") = LBLSumAssured.Text
            .Item("PremAmount") = LBLPremAmount.Text
            .Item("PremFreq") = LBLPremFreq.Text
            .Item("LstPremDt") = TTDLstPremDt.Text
            .Item("LstPremAmt") = TTNLstPremAmt.NumericValue
            .Item("DInsCmpID") = DTXTInsCmpID.Text
            .Item("InsCmpID") = TXTInsCmpID.Text
            .Item("ChqNo") = TXTChqNo.Text
            .Item("ChqDt") = TTDChqDt.Text
            ' The checkbox is stored through FnRtnBlnValue and restored through FnSetBlnValue, so
            ' both must agree on the stored form.
            .Item("DisbToBr") = FnRtnBlnValue(CHKDisbToBr)
            .Item("DisbDt") = TTDDisbDt.Text
        End With
        With FnRow("TBLCONTROL")
            .Item("BusnsDate") = HDNBusnsDate.Value
            .Item("NewOprBDate") = HDNNewOprBDate.Value
            .Item("OprBrID") = HDNOprBrID.Value
            ' The grid is carried as four columns: rows, totals, deleted rows and count.
            ' FnRetriveFromDs assigns them back through the same four properties.
            .Item("GrdCommsn_GrdXml") = GRDGrdCommsn.GetGridXml
            .Item("GrdCommsn_TotXml") = GRDGrdCommsn.GetTotXml
            .Item("GrdCommsn_DelRows") = GRDGrdCommsn.GetDelRows
            .Item("GrdCommsn_GridRecCnt") = GRDGrdCommsn.GetRecCnt
        End With
        With FnRow("TBLCONTROLDEF")
            .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            .Item("URL") = HDN_URL.Value
            .Item("DynTlBrChange") = HdnDynTlBrChange.Value
            .Item("DisableAll") = HDNDisableAll.Value
        End With
        ' TBLOMTASK is given a row before the dataset goes to ProcClearOMTaskDS.
        FnRow("TBLOMTASK")
        ProcClearOMTaskDS(dsFlds)
    End Function

    ''' <summary>
    ''' The status bar is filled from entity values through FnRtnColValue, which gives "" when
    ''' ColnEntVar is unset. The controls are then filled from row 0 of each table.
    ''' </summary>
    Function FnRetriveFromDs()
        sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
        sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
        sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
        sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
        With FnRow("INS_tCommsnDetls")
            DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
            TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
            DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
            TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
            DTXTAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
            TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
            TTDBusnsDt.Text = FnChkDBNull(.Item("BusnsDt"), "String")
            TTNCommAmt.Text = FnChkDBNull(.Item("CommAmt"), "String")
            MULRemarks.Text = objEncoder.Decode(FnChkDBNull(.Item("Remarks"), "String"))
            LBLPolicyNo.Text = FnChkDBNull(.Item("PolicyNo"), "String")
            LBLPolicyDescr.Text = FnChkDBNull(.Item("PolicyDescr"), "String")
            LBLSumAssured.Text = FnChkDBNull(.Item("SumAssured"), "String")
            LBLPremAmount.Text = FnChkDBNull(.Item("PremAmount"), "String")
            LBLPremFreq.Text = FnChkDBNull(.Item("PremFreq"), "String")
            TTDLstPremDt.Text = FnChkDBNull(.Item("LstPremDt"), "String")
            TTNLstPremAmt.Text = FnChkDBNull(.Item("LstPremAmt"), "String")
            DTXTInsCmpID.Text = FnChkDBNull(.Item("DInsCmpID"), "String")
            TXTInsCmpID.Text = FnChkDBNull(.Item("InsCmpID"), "String")
            TXTChqNo.Text = FnChkDBNull(.Item("ChqNo"), "String")
            TTDChqDt.Text = FnChkDBNull(.Item("ChqDt"), "String")
            FnSetBlnValue(CHKDisbToBr, FnChkDBNull(.Item("DisbToBr"), "String"))
            TTDDisbDt.Text = FnChkDBNull(.Item("DisbDt"), "String")
        End With
        With FnRow("TBLCONTROL")
            HDNBusnsDate.Value = FnChkDBNull(.Item("BusnsDate"), "String")
            HDNNewOprBDate.Value = FnChkDBNull(.Item("NewOprBDate"), "String")
            HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            GRDGrdCommsn.GetGridXml = FnChkDBNull(.Item("GrdCommsn_GrdXml"), "String")
            GRDGrdCommsn.GetTotXml = FnChkDBNull(.Item("GrdCommsn_TotXml"), "String")
            GRDGrdCommsn.GetDelRows = FnChkDBNull(.Item("GrdCommsn_DelRows"), "String")
            ' Only this column is read with "Int32", matching the type it was given in
            ' FnInitDataset.
            GRDGrdCommsn.GetRecCnt = FnChkDBNull(.Item("GrdCommsn_GridRecCnt"), "Int32")
        End With
        With FnRow("TBLCONTROLDEF")
            HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
        End With
        ' As in FnAssignToDataset, TBLOMTASK is given a row before dsFlds goes to
        ' FnGetOMTaskGroup.
        FnRow("TBLOMTASK")
        FnGetOMTaskGroup(dsFlds)
    End Function

    ''' <summary>Empties every field of the dataset's rows (the grid's row count is 0).</summary>
    Function FnClearDataset()
        ' TBLOMTASK is left out of the loop and handled only by ProcClearOMTaskDS at the end.
        For Each dtTable As DataTable In dsFlds.Tables
            If dtTable.TableName = "TBLOMTASK" Then Continue For
            Dim drRow As DataRow = FnRow(dtTable.TableName)
            For Each dcColumn As DataColumn In dtTable.Columns
                ' The value is picked by column type. A String column gets "" and any other gets
                ' 0, so GrdCommsn_GridRecCnt becomes 0 and every other column becomes "".
                drRow(dcColumn) = If(dcColumn.DataType Is GetType(String), "", 0)
            Next
        Next
        ProcClearOMTaskDS(dsFlds)
    End Function
#End Region

#Region " Clear, enable and focus "
    Public Function FnClearParentFrmCtls()
    End Function

    ''' <summary>
    ''' Clears the non-key fields, the grid and the TBLCONTROLDEF hidden values. Branch, product and
    ''' account boxes and the business-date hidden fields are left as they are. Of the keys, only
    ''' the account is cleared, by FnClearKeyCtls.
    ''' </summary>
    Public Function FnClearCtls()
        TTDBusnsDt.Text = ""
        TTNCommAmt.Text = ""
        MULRemarks.Text = ""
        LBLPolicyNo.Text = ""
        LBLPolicyDescr.Text = ""
        LBLSumAssured.Text = ""
        LBLPremAmount.Text = ""
        LBLPremFreq.Text = ""
        TTDLstPremDt.Text = ""
        TTNLstPremAmt.Text = ""
        DTXTInsCmpID.Text = ""
        TXTInsCmpID.Text = ""
        TXTChqNo.Text = ""
        TTDChqDt.Text = ""
        ' The checkbox is reset by passing "N" to FnSetBlnValue, the same path FnRetriveFromDs
        ' uses for the stored value.
        FnSetBlnValue(CHKDisbToBr, "N")
        TTDDisbDt.Text = ""
        GRDGrdCommsn.ClearGrid()
        HDN_HDU_PK_ID.Value = ""
        HDN_URL.Value = ""
        HdnDynTlBrChange.Value = ""
        HDNDisableAll.Value = ""
    End Function

    Public Function FnClearParentFrmKeyCtls()
    End Function

    Public Function FnClearKeyCtls()
        DTXTAcctID.Text = ""
        TXTAcctID.Text = ""
    End Function

    ''' <summary>
    ''' Focus goes to the client id "TTDBusnsDt_TEXT", and only when the date box is enabled, so a
    ''' disabled form takes no focus call.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        If TTDBusnsDt.Enabled Then SetFocus("TTDBusnsDt_TEXT")
    End Function

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
    End Function

    ''' <summary>
    ''' Only the editable non-key fields change. Labels and the D-prefixed display boxes are not
    ''' touched. The add button uses Disabled, so it takes the inverse of Enabled.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        TTDBusnsDt.Enabled = Enabled
        TTNCommAmt.Enabled = Enabled
        MULRemarks.Enabled = Enabled
        TTDLstPremDt.Enabled = Enabled
        TTNLstPremAmt.Enabled = Enabled
        TXTInsCmpID.Enabled = Enabled
        TXTChqNo.Enabled = Enabled
        TTDChqDt.Enabled = Enabled
        CHKDisbToBr.Enabled = Enabled
        TTDDisbDt.Enabled = Enabled
        GRDGrdCommsn.Enabled = Enabled
        btnAddToGRDGrdCommsn.Disabled = Not Enabled
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
    End Function

    ''' <summary>
    ''' Only the three key textboxes change. Their find buttons are switched separately by
    ''' FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        TXTBrID.Enabled = Enabled
        TXTPrdID.Enabled = Enabled
        TXTAcctID.Enabled = Enabled
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
    End Function

    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        ' Branch, product and account find buttons follow Enabled together.
        FnEnableFind(Enabled, TTFTXTBrID, TTFTXTPrdID, TTFTXTAcctID)
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        ' Only the insurance company find button is switched here.
        FnEnableFind(Enabled, TTFTXTInsCmpID)
    End Function

    ''' <summary>
    ''' Each button gets Disabled set to the inverse of Enabled and its class swapped between "find"
    ''' and "finddisabled", so its look follows its state. An empty ArrButtons changes nothing.
    ''' </summary>
    Private Sub FnEnableFind(ByVal Enabled As Boolean, ByVal ParamArray ArrButtons() As HtmlControls.HtmlInputButton)
        For Each BtnFind As HtmlControls.HtmlInputButton In ArrButtons
            BtnFind.Disabled = Not Enabled
            BtnFind.Attributes("Class") = If(Enabled, "find", "finddisabled")
        Next
    End Sub
#End Region

End Class
