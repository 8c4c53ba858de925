' Manages the insurance instance entry page: clearing, enabling and focusing its controls,
' resetting the shared dataset dsFlds, and sending that dataset to objOMan and back.
' FnAssignToDataset copies control values into dsFlds, and objXmlMsg serializes them. An objOMan
' call receives the XML, and its returned XML is loaded back into dsFlds. FnExecuteTask then reads
' evTaskName from the refreshed dataset and turns each task name into a client script call and a
' server task call. FnShowNonKeyFlds switches the page between key entry and data entry by
' enabling one group of controls and disabling the other.
Imports System.Web.UI
Imports System.Data
Imports System.Web.UI.WebControls

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Resets every non-key input on the page to an empty state: hidden fields through Value,
    ''' validate text boxes and plain text boxes through Text, check boxes through FnSetBlnValue
    ''' with False, and the nominee grid through ClearGrid. The key boxes are left alone here;
    ''' FnClearKeyCtls handles them separately, so a caller that wants a full reset needs both.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            'HDNMnuID Textbox Clear'
            HDNHdnMnuID.Value = ""
            'HDNCusAdd Textbox Clear'
            HDNCusAdd.Value = ""
            'HDNHdnRead Textbox Clear'
            HDNHdnRead.Value = ""
            'HDNNomAdd Textbox Clear'
            HDNNomAdd.Value = ""
            'HDNNomRead Textbox Clear'
            HDNNomRead.Value = ""
            'VLBInsExpDt Validatetextbox Clear'
            VLBInsExpDt.Text = ""
            'DVLBCusID Direct Validatetextbox Clear'
            DVLBCusID.Text = ""
            'VLBCusID Validatetextbox Clear'
            VLBCusID.Text = ""
            'VLBAcctLName Validatetextbox Clear'
            VLBAcctLName.Text = ""
            'CHKRepAgent Checkbox Field'
            FnSetBlnValue(CHKRepAgent, False)
            'DVLBPolicyID Direct Validatetextbox Clear'
            DVLBPolicyID.Text = ""
            'VLBPolicyID Validatetextbox Clear'
            VLBPolicyID.Text = ""
            'VLBPolicyTypeID Validatetextbox Clear'
            VLBPolicyTypeID.Text = ""
            'VLBPolicyNo Validatetextbox Clear'
            VLBPolicyNo.Text = ""
            'VLBInsStDt Validatetextbox Clear'
            VLBInsStDt.Text = ""
            'VLBDurationYrs Validatetextbox Clear'
            VLBDurationYrs.Text = ""
            'VLBPremFreq Validatetextbox Clear'
            VLBPremFreq.Text = ""
            'VLBSumAssured Validatetextbox Clear'
            VLBSumAssured.Text = ""
            'VLBPremAmount Validatetextbox Clear'
            VLBPremAmount.Text = ""
            'DVLBAgentID Direct Validatetextbox Clear'
            DVLBAgentID.Text = ""
            'VLBAgentID Validatetextbox Clear'
            VLBAgentID.Text = ""
            'DVLBDDCID Direct Validatetextbox Clear'
            DVLBDDCID.Text = ""
            'VLBDDCID Validatetextbox Clear'
            VLBDDCID.Text = ""
            'VLBAreaCd Validatetextbox Clear'
            VLBAreaCd.Text = ""
            'VLBLoantype Validatetextbox Clear'
            VLBLoantype.Text = ""
            'VLBLoanAcctNo Validatetextbox Clear'
            VLBLoanAcctNo.Text = ""
            'MULAccountDet MultiLineTextbox Clear'
            MULAccountDet.Text = objEncoder.Decode("")
            'GRDNomineeDetails Grid Clear'
            GRDNomineeDetails.ClearGrid()
            'CHKIfExist Checkbox Field'
            FnSetBlnValue(CHKIfExist, False)
            'TXTBrId_SAM_tBrMst Textbox Clear'
            TXTBrId_SAM_tBrMst.Text = ""
            'TXTNominID Textbox Clear'
            TXTNominID.Text = ""
            'TXTTitle Textbox Clear'
            TXTTitle.Text = ""
            'TXTInitial Textbox Clear'
            TXTInitial.Text = ""
            'TXTApplnLName Textbox Clear'
            TXTApplnLName.Text = ""
            'TXTNominReln Textbox Clear'
            TXTNominReln.Text = ""
            'HDN_HDU_PK_ID Textbox Clear'
            HDN_HDU_PK_ID.Value = ""
            'HDN_URL Textbox Clear'
            HDN_URL.Value = ""
            'HdnDynTlBrChange TextBox Clear'
            HdnDynTlBrChange.Value = ""
            'HDNDisableAll TextBox Clear'
            HDNDisableAll.Value = ""
        Catch
            ' A bare Throw rethrows the caught exception with its original stack trace, so the
            ' caller sees the real failure point; most methods here wrap their body the same way.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Parent-form counterpart of FnClearKeyCtls, kept so callers can treat parent and own key
    ''' controls with the same pair of calls.
    ''' </summary>
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the account ID pair, the direct DTXTAcctID and the TXTAcctID key box; the branch
    ''' and product key boxes keep their values.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            'DTXTAcctID Key Clear'
            DTXTAcctID.Text = ""
            'TXTAcctID Key Clear'
            TXTAcctID.Text = ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves focus to the first data field, VLBInsExpDt. Both branches of the IsChildPage test do
    ''' the same thing, so the result does not depend on whether the page is a child page.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            ' Focus is set only when the control is enabled, so after FnShowNonKeyFlds(False)
            ' disables the data fields no focus call is made here.
            If IsChildPage Then
                If VLBInsExpDt.Enabled = True Then
                    SetFocus("VLBInsExpDt")
                End If
            Else
                If VLBInsExpDt.Enabled = True Then
                    SetFocus("VLBInsExpDt")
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
    ''' <summary>
    ''' Switches every data-entry control on or off together. Web controls take Enabled directly,
    ''' while the HTML buttons ADDADDRESS, btnAddToGRDNomineeDetails and ADDNomineeAdd expose
    ''' Disabled, so the flag is inverted with IIf for them: Enabled True gives Disabled False.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            'VLBInsExpDt Validatetextbox Control Enable/Disable'
            VLBInsExpDt.Enabled = Enabled
            'VLBCusID Validatetextbox Control Enable/Disable'
            VLBCusID.Enabled = Enabled
            'VLBAcctLName Validatetextbox Control Enable/Disable'
            VLBAcctLName.Enabled = Enabled
            'ADDADDRESS Enable/Disable'
            ADDADDRESS.Disabled = IIf(Enabled = True, False, True)
            'CHKRepAgent Checkbox Control Enable/Disable'
            CHKRepAgent.Enabled = Enabled
            'VLBPolicyID Validatetextbox Control Enable/Disable'
            VLBPolicyID.Enabled = Enabled
            'VLBPolicyTypeID Validatetextbox Control Enable/Disable'
            VLBPolicyTypeID.Enabled = Enabled
            'VLBPolicyNo Validatetextbox Control Enable/Disable'
            VLBPolicyNo.Enabled = Enabled
            'VLBInsStDt Validatetextbox Control Enable/Disable'
            VLBInsStDt.Enabled = Enabled
            'VLBDurationYrs Validatetextbox Control Enable/Disable'
            VLBDurationYrs.Enabled = Enabled
            'VLBPremFreq Validatetextbox Control Enable/Disable'
            VLBPremFreq.Enabled = Enabled
            'VLBSumAssured Validatetextbox Control Enable/Disable'
            VLBSumAssured.Enabled = Enabled
            'VLBPremAmount Validatetextbox Control Enable/Disable'
            VLBPremAmount.Enabled = Enabled
            'VLBAgentID Validatetextbox Control Enable/Disable'
            VLBAgentID.Enabled = Enabled
            'VLBDDCID Validatetextbox Control Enable/Disable'
            VLBDDCID.Enabled = Enabled
            'VLBAreaCd Validatetextbox Control Enable/Disable'
            VLBAreaCd.Enabled = Enabled
            'VLBLoantype Validatetextbox Control Enable/Disable'
            VLBLoantype.Enabled = Enabled
            'VLBLoanAcctNo Validatetextbox Control Enable/Disable'
            VLBLoanAcctNo.Enabled = Enabled
            'MULAccountDet MultiLineTextbox Enable/Disable'
            MULAccountDet.Enabled = Enabled
            'GRDNomineeDetails Grid Control Enable/Disable'
            GRDNomineeDetails.Enabled = Enabled
            'btnAddToGRDNomineeDetails Enable/Disable'
            btnAddToGRDNomineeDetails.Disabled = IIf(Enabled = True, False, True)
            'CHKIfExist Checkbox Control Enable/Disable'
            CHKIfExist.Enabled = Enabled
            'TXTBrId_SAM_tBrMst TextBox Enable/Disable'
            TXTBrId_SAM_tBrMst.Enabled = Enabled
            'TXTNominID TextBox Enable/Disable'
            TXTNominID.Enabled = Enabled
            'TXTTitle TextBox Enable/Disable'
            TXTTitle.Enabled = Enabled
            'TXTInitial TextBox Enable/Disable'
            TXTInitial.Enabled = Enabled
            'TXTApplnLName TextBox Enable/Disable'
            TXTApplnLName.Enabled = Enabled
            'TXTNominReln TextBox Enable/Disable'
            TXTNominReln.Enabled = Enabled
            'ADDNomineeAdd Enable/Disable'
            ADDNomineeAdd.Disabled = IIf(Enabled = True, False, True)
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
    ''' <summary>
    ''' Toggles only the two address buttons, using the same inverted Disabled setting that
    ''' FnEnableCtls applies to them.
    ''' </summary>
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            'ADDADDRESS Enable/Disable'
            ADDADDRESS.Disabled = IIf(Enabled = True, False, True)
            'ADDNomineeAdd Enable/Disable'
            ADDNomineeAdd.Disabled = IIf(Enabled = True, False, True)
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
    ''' Enables or disables the three key boxes, branch, product and account. FnShowNonKeyFlds
    ''' always passes the opposite of what it passes to FnEnableCtls, so key and data fields are
    ''' never editable at the same time.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            'TXTBrID Key Enable/Disable'
            TXTBrID.Enabled = Enabled
            'TXTPrdID Key Enable/Disable'
            TXTPrdID.Enabled = Enabled
            'TXTAcctID Key Enable/Disable'
            TXTAcctID.Enabled = Enabled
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
    'Function to Enable and Diable the Subkeys with Find Symbol.
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        ' Drives the find buttons beside the three key boxes, setting both their Disabled state
        ' and their CSS class so their look follows their state.
        Try
            'TTFTXTBrID Direct Find For Subkey Enable/Disable'
            TTFTXTBrID.Disabled = IIf(Enabled = True, False, True)
            'TTFTXTPrdID Direct Find For Subkey Enable/Disable'
            TTFTXTPrdID.Disabled = IIf(Enabled = True, False, True)
            'TTFTXTAcctID Direct Find For Subkey Enable/Disable'
            TTFTXTAcctID.Disabled = IIf(Enabled = True, False, True)
            ' The class attribute is removed first and then added again with exactly one value,
            ' find when enabled or finddisabled when disabled.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
                TTFTXTAcctID.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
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
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    'FnGetOrSetAddDet Function Get the values from the field to be copied and What table the fied should get copied to'
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' Only the SetXml True path does anything: it copies column CtlName of row 0 of table
        ' TableName into the hidden Hdnxml field. A missing table or column, or an empty table,
        ' raises an exception that is rethrown.
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables.Item(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks every field column in dsFlds so the next round trip starts from an empty record. Each
    ''' table is first given a row 0 if it has none, because all the code here and in the round-trip
    ''' methods addresses Rows(0) directly.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim dr As DataRow
            ' Count <= 0 means the table is empty; a new row from NewRow is added so the With
            ' block below has a row to write to.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                dr = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(dr)
            End If
            With dsFlds.Tables("INS_tInstEnt").Rows(0)
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("InsExpDt") = ""
                .Item("DCusID") = ""
                .Item("CusID") = ""
                .Item("AcctLName") = ""
                .Item("RepAgent") = ""
                .Item("DPolicyID") = ""
                .Item("PolicyID") = ""
                .Item("PolicyTypeID") = ""
                .Item("PolicyNo") = ""
                .Item("InsStDt") = ""
                .Item("DurationYrs") = ""
                .Item("PremFreq") = ""
                .Item("SumAssured") = ""
                .Item("PremAmount") = ""
                .Item("DAgentID") = ""
                .Item("AgentID") = ""
                .Item("DDDCID") = ""
                .Item("DDCID") = ""
                .Item("AreaCd") = ""
                .Item("Loantype") = ""
                .Item("LoanAcctNo") = ""
                .Item("AccountDet") = ""
            End With
            ' TBLCONTROL holds page state rather than entity fields: address flags, business date,
            ' and the nominee grid's XML, totals, deleted rows and record count.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("CusAdd") = ""
                .Item("HdnRead") = ""
                .Item("NomAdd") = ""
                .Item("NomRead") = ""
                .Item("HdnBusnsDt") = ""
                .Item("NomineeDetails_GrdXml") = ""
                .Item("NomineeDetails_TotXml") = ""
                .Item("NomineeDetails_DelRows") = ""
                ' The grid record count is reset to the number 0 rather than an empty string,
                ' unlike every other column in this method.
                .Item("NomineeDetails_GridRecCnt") = 0
                .Item("IfExist") = ""
            End With
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                .Item("ADDRESS") = ""
                .Item("NomineeAdd") = ""
            End With
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                dr = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                .Item("BrId_SAM_tBrMst") = ""
            End With
            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                dr = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(dr)
            End If
            With dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
                .Item("NominID") = ""
                .Item("NominReln") = ""
            End With
            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                dr = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(dr)
            End If
            With dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
                .Item("Title") = ""
                .Item("Initial") = ""
                .Item("ApplnLName") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK only gets its row 0 ensured here; ProcClearOMTaskDS is then handed the
            ' whole dataset to clear it.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Puts the page into data-entry mode when ShwNonKeyflds is True, and into key-entry mode when
    ''' it is False. On a child page the parent form's controls are all disabled whatever the mode.
    ''' Otherwise the parent's data controls follow the flag and its key controls get the opposite.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then
                FnEnableParentFrmCtls(False) 'Enable The Parent Form Ctl(Enabling The All Control In The Parent Form)'
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds) 'Enable The Parent Form Ctl(Enabling The All Control In The Parent Form)'
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            ' The page's own controls follow the same rule: data and sub controls get the flag,
            ' key and sub-key controls get its negation. For example, True enables VLBInsExpDt and
            ' disables TXTBrID.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' When IsSetFocus is left at its default of True, focus goes to the first control of
            ' whichever group was just enabled.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves focus to the first key box, TXTBrID, only if it is enabled; as in FnFocusToFirstCtl,
    ''' both IsChildPage branches behave the same.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If
            Else
                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves the record: controls are copied into dsFlds and stamped with evDateTime, then the
    ''' serialized dataset goes to objOMan.FnSetToDB along with blnAllowOverride. Element 1 of the
    ''' returned pair is XML that is parsed back into dsFlds, replacing the page's data. Element 0
    ''' is returned to the caller as the message.
    ''' </summary>
    Public Function FnExecuteValues() As Object
        Try
            'FnAssignToDataset Function to Assign the Values from Field to the Dataset'
            FnAssignToDataset()
            ' The timestamp is the date formatted with Global_asax.DateFormat, two spaces, then
            ' TimeOfDay as text, so a time of 14:05:09 gives a value ending in 14:05:09 plus
            ' fractional seconds.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Function to store the Values of the Dataset to Database'
            Dim strRtn_ErrorMessage(1) As String
            ' The array declared just above is replaced by whatever FnSetToDB returns; code below
            ' reads indexes 0 and 1, so the result must have at least two elements.
            strRtn_ErrorMessage = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Function to Convert XMLString to Dataset'
            objXmlMsg.FuncGetXMLString(strRtn_ErrorMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strRtn_ErrorMessage(0)
            ' Runs after the dataset has been reloaded, so evTaskName is read from the values the
            ' server just sent back.
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same steps as FnExecuteValues: assign, stamp, FnSetToDB, reload the dataset,
    ''' return element 0, then run tasks.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            'FnAssignToDataset Function to Assign the Values from Field to the Dataset'
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Function to store the Values of the Dataset to Database'
            Dim strRtn_ErrorMessage(1) As String
            strRtn_ErrorMessage = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Function to Convert XMLString to Dataset'
            objXmlMsg.FuncGetXMLString(strRtn_ErrorMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strRtn_ErrorMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sends the current dataset to objOMan.FnCallFrmUIEvent together with the control and event
    ''' names, so the server can react to a single UI event. It then reloads dsFlds from the
    ''' returned XML and runs any tasks it names.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            'FnAssignToDataset Function to Assign the Values from Field to the Dataset'
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Function to the Active UI Enent of the Fly
            Dim strRtn_ErrorMessage(1) As String
            ' CtlName and EventName are passed through unchanged; blnAllowOverride is passed as in
            ' the other round trips.
            strRtn_ErrorMessage = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            'Function to Convert XMLString to Dataset'
            objXmlMsg.FuncGetXMLString(strRtn_ErrorMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strRtn_ErrorMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Page-load round trip through objOMan.FnInitPage. Unlike the other three round trips it does
    ''' not call FnAssignToDataset, so it sends dsFlds as it already stands instead of reading the
    ''' controls first.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            ' The evDateTime stamp is written before the dataset is serialized, so the server
            ' receives the time of this call.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Function on Pageload
            Dim strRtn_ErrorMessage(1) As String
            strRtn_ErrorMessage = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Function to Convert XMLString to Dataset'
            objXmlMsg.FuncGetXMLString(strRtn_ErrorMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strRtn_ErrorMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits a pipe-separated list of task names and handles each one. With a function name it
    ''' builds a script of calls: Value A|B with FnName FnExecuteTasks gives
    ''' FnExecuteTasks('A');FnExecuteTasks('B');. With an empty FnName it instead passes each name
    ''' to FnExeCuteServerTasks and builds no script.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            ' Split with no pipe present yields a one-element array, so a single task name still
            ' runs once.
            Dim TaskNames() As String = Split(Value, "|")
            Dim iCnt As Integer
            Dim StrScript As String
            Dim FullLen As Integer = TaskNames.Length - 1
            For iCnt = 0 To FullLen
                ' StrScript starts as Nothing; concatenating a string onto it in VB gives the
                ' string, so the first task needs no special case.
                If FnName <> "" Then
                    StrScript += FnName + "('" + TaskNames(iCnt) + "');"
                Else
                    ' The server path only calls FnExeCuteServerTasks and leaves StrScript
                    ' unassigned, so the return value is Nothing here.
                    FnExeCuteServerTasks(TaskNames(iCnt))
                End If
            Next
            Return StrScript
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the task list from the evTaskName column, keeps it in ViewState under ScrTaskName,
    ''' and, when it is not empty, runs the list twice. The first pass emits a client script block;
    ''' the second calls the server-side task handler for each name. It then calls
    ''' AsgnEntColintoStorage.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            'Function to execute Server and Client Functions'
            ViewState.Item("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task list skips the script, the server pass and AsgnEntColintoStorage
            ' altogether.
            If ViewState.Item("ScrTaskName") <> "" Then
                ' The script wraps one FnExecuteTasks call per task name in a SCRIPT element, so
                ' the tasks run on the client in list order once the page loads.
                Dim ScrVar As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState.Item("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Two registration keys are used so that a call with IsFromPB True and one with
                ' False can each add a block to the same response; a second registration under the
                ' same key is ignored by RegisterStartupScript.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", ScrVar)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScrVar)
                End If
                ' Second pass over the same list with an empty function name, which sends each
                ' task name to FnExeCuteServerTasks; its return value is not used.
                FnSplitTaskGrp(ViewState.Item("ScrTaskName"), "")
                ' Called only after both passes, so whatever it stores reflects the dataset after
                ' the tasks were processed.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns a fixed XML document that pairs each page control name with its display caption, one
    ''' Table element per control inside a DETAIL root.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            ' The entries are ordered by PageCtlName and include hidden and group names as well as
            ' visible fields, so anything that looks a caption up by control name finds it here.
            Return ("<DETAIL>  <Table>    <PageCtlName>AccountDet</PageCtlName>    <PageCtlCaption>Asset Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AccountDetails</PageCtlName>    <PageCtlCaption>AccountDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AcctLName</PageCtlName>    <PageCtlCaption>Account Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ADDRESS</PageCtlName>    <PageCtlCaption>Address</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AgentID</PageCtlName>    <PageCtlCaption>Agent ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ApplnLName</PageCtlName>    <PageCtlCaption>Nominee Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AreaCd</PageCtlName>    <PageCtlCaption>Area Code</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BrId_SAM_tBrMst</PageCtlName>    <PageCtlCaption>Nominee Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CusAdd</PageCtlName>    <PageCtlCaption>HdnCusadd</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CusID</PageCtlName>    <PageCtlCaption>Customer/Folio NO</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DDCID</PageCtlName>    <PageCtlCaption>DDC ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DurationYrs</PageCtlName>    <PageCtlCaption>Duration in Years</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnBusnsDt</PageCtlName>    <PageCtlCaption>BusinessDate</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnMnuID</PageCtlName>    <PageCtlCaption>HdnMnuID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnRead</PageCtlName>    <PageCtlCaption>HdnRead</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IfExist</PageCtlName>    <PageCtlCaption>If Nominee Exist</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Initial</PageCtlName>    <PageCtlCaption>Initial</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsExpDt</PageCtlName>    <PageCtlCaption>Insurance Expiry Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsStDt</PageCtlName>    <PageCtlCaption>Insurance Start Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoanAcctNo</PageCtlName>    <PageCtlCaption>Loan Account No</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoanDetails</PageCtlName>    <PageCtlCaption>LoanDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Loantype</PageCtlName>    <PageCtlCaption>Loan Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomAdd</PageCtlName>    <PageCtlCaption>HdnNomAdd</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeAdd</PageCtlName>    <PageCtlCaption>Nominee Address</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeDetails</PageCtlName>    <PageCtlCaption>Nominee Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeDetails</PageCtlName>    <PageCtlCaption>NomineeDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NominID</PageCtlName>    <PageCtlCaption>Nominee ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NominReln</PageCtlName>    <PageCtlCaption>Nominee Relationship</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomRead</PageCtlName>    <PageCtlCaption>HdnNomRead</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Insurance Instance Entity</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyDetails</PageCtlName>    <PageCtlCaption>PolicyDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyID</PageCtlName>    <PageCtlCaption>Policy ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyNo</PageCtlName>    <PageCtlCaption>Policy No</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyTypeID</PageCtlName>    <PageCtlCaption>Policy Type ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PremAmount</PageCtlName>    <PageCtlCaption>Premium Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PremFreq</PageCtlName>    <PageCtlCaption>Premium Frequency</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RepAgent</PageCtlName>    <PageCtlCaption>IS Zalveno Agent</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SumAssured</PageCtlName>    <PageCtlCaption>Sum Assured</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Title</PageCtlName>    <PageCtlCaption>Title</PageCtlCaption>  </Table></DETAIL>")
        Catch
            Throw
        End Try
    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

End Class
