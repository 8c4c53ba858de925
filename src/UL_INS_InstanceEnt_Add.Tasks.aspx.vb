' Task-side helpers for an insurance instance entry page: they reset the shared dataset dsFlds,
' switch which group of controls can be edited, and send dsFlds as an XML message through objOMan
' for save, print, UI events and page start-up. Each send method stamps evDateTime, serialises
' dsFlds with objXmlMsg, calls objOMan, passes the second element of the reply back to
' FuncGetXMLString with dsFlds, and returns the first element. All send methods except the
' start-up one first copy the controls into dsFlds with FnAssignToDataset. FnExecuteTask reads the
' task list in evTaskName, emits a client call for each task and runs the matching server step.
' Every method rethrows any exception to its caller unchanged.
Imports System.Web.UI.WebControls

Partial Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Puts every table the page uses back to a single blank first row. Text columns become "" and
    ''' the numeric ones (DurationYrs, SumAssured, PremAmount, NomineeDetails_GridRecCnt) become 0.
    ''' Only row 0 is reset, and any further rows are left as they are.
    ''' </summary>
    Function FnClearDataset()
        Try
            ' A row is added first when the table is empty, so that Rows(0) below always exists
            ' and does not raise an index error.
            If dsFlds.Tables("INS_tInstEnt").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("INS_tInstEnt").NewRow
                dsFlds.Tables("INS_tInstEnt").Rows.Add(dr)
            End If
            With dsFlds.Tables("INS_tInstEnt").Rows(0)
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("DCusBrID") = ""
                .Item("CusBrID") = ""
                .Item("DCusID") = ""
                .Item("CusID") = ""
                .Item("AcctLName") = ""
                .Item("DPolicyID") = ""
                .Item("PolicyID") = ""
                .Item("PolicyTypeID") = ""
                .Item("PolicyNo") = ""
                .Item("InsStDt") = ""
                .Item("DurationYrs") = 0
                .Item("InsExpDt") = ""
                .Item("PremFreq") = ""
                .Item("SumAssured") = 0
                .Item("PremAmount") = 0
                .Item("RepAgent") = ""
                .Item("DAgentID") = ""
                .Item("AgentID") = ""
                .Item("DDDCID") = ""
                .Item("DDCID") = ""
                .Item("AreaCd") = ""
                .Item("Loantype") = ""
                .Item("LoanAcctNo") = ""
                .Item("AccountDet") = ""
            End With
            ' TBLCONTROL holds the page's hidden state, such as the nominee grid XML and its row
            ' count, and it is cleared together with the entity fields.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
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
                .Item("NomineeDetails_GridRecCnt") = 0
                .Item("IfExist") = ""
            End With
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tAddDetl").NewRow
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tAddDetl").Rows(0)
                .Item("ADDRESS") = ""
                .Item("NomineeAdd") = ""
            End With
            If dsFlds.Tables("SAM_tBrMst").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("SAM_tBrMst").NewRow
                dsFlds.Tables("SAM_tBrMst").Rows.Add(dr)
            End If
            With dsFlds.Tables("SAM_tBrMst").Rows(0)
                .Item("DBrId_SAM_tBrMst") = ""
                .Item("BrId_SAM_tBrMst") = ""
            End With
            If dsFlds.Tables("DEP_tAcctNominLnk").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("DEP_tAcctNominLnk").NewRow
                dsFlds.Tables("DEP_tAcctNominLnk").Rows.Add(dr)
            End If
            With dsFlds.Tables("DEP_tAcctNominLnk").Rows(0)
                .Item("DNominID") = ""
                .Item("NominID") = ""
                .Item("NominReln") = ""
            End With
            If dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("DEP_tApplntNomneeDetl").NewRow
                dsFlds.Tables("DEP_tApplntNomneeDetl").Rows.Add(dr)
            End If
            With dsFlds.Tables("DEP_tApplntNomneeDetl").Rows(0)
                .Item("Title") = ""
                .Item("Initial") = ""
                .Item("ApplnLName") = ""
            End With

            ' TBLCONTROLDEF holds page-level values such as URL and DisableAll, and it is blanked
            ' the same way as the other tables.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' Only the row is ensured here, because the TBLOMTASK columns are reset by
            ' ProcClearOMTaskDS below.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the page between key entry and detail entry: when ShwNonKeyflds is True, the
    ''' non-key controls are enabled and the key controls disabled, and False does the reverse. On
    ''' the current page the two groups are therefore never enabled at the same time.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' A child page locks every control of the parent frame, key and non-key alike,
            ' whatever the flag says.
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds) 'For Current Page
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Focus follows the group that was just enabled: the first non-key control when
            ' showing details, otherwise the first key control.
            If IsSetFocus = True Then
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
    ''' Both branches give the same result. TXTBrID gets focus only while it is enabled, so a
    ''' disabled key field is never focused.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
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
    ''' Save path: copies the control values into dsFlds, stamps the time, sends the data through
    ''' FnSetToDB and returns the first element of the reply.
    ''' </summary>
    Function FnExecuteValues()
        Try
            FnAssignToDataset()

            ' evDateTime is built as the date in Global_asax.DateFormat, two spaces, then TimeSpan
            ' text, for example "14:05:09.1234567" (fractional seconds appear when they are
            ' non-zero).
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strTemp() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The second element of the reply goes back with dsFlds and ColnEntVar, and any
            ' message from it is held in StrRtnErrMsg.
            objXmlMsg.FuncGetXMLString(strTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strTemp(0)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the same steps as FnExecuteValues, including the FnSetToDB call, so a print request
    ''' reaches objOMan exactly as a save does.
    ''' </summary>
    Function FnPrintValues()
        Try

            FnAssignToDataset()

            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strTemp() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strTemp(0)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the name of the control and the event that fired along with the serialised page data,
    ''' so objOMan can react to that specific UI event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()

            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strTemp() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strTemp(0)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Start-up call: FnAssignToDataset is not run, so dsFlds is sent as it stands, for example
    ''' straight after FnClearDataset.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try


            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strTemp() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTemp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strTemp(0)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits a "|" separated task list. With FnName set, it builds a script string, for example
    ''' "A|B" with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty
    ''' FnName, it instead calls FnExeCuteServerTasks once per task, and the result stays unset.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            ' A value with no "|" gives a one-element array, so a single task name is still
            ' handled.
            Dim ArTaskGrp() As String = Split(Value, "|")
            Dim intCount As Integer
            Dim Ir As Integer

            intCount = ArTaskGrp.Length - 1
            For Ir = 0 To intCount
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & ArTaskGrp(Ir) & "');"
                Else
                    FnExeCuteServerTasks(ArTaskGrp(Ir))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the tasks named in evTaskName on both sides: the client calls go into a startup script,
    ''' and the server step runs for each name. The name is kept in ViewState between these steps.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips everything, which also keeps Split from yielding one blank
            ' task.
            If ViewState("ScrTaskName") <> "" Then
                Dim ClScripts As String
                ClScripts = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' The script key depends on IsFromPB. A key that is already registered in the same
                ' request is ignored, so each path emits its script at most once per request.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", ClScripts)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ClScripts)
                End If
                ' The list is split a second time with an empty function name, which selects the
                ' server-side branch of FnSplitTaskGrp.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML map from page control names to display captions, with one Table element
    ''' per control. NomineeDetails appears twice with two different captions.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AccountDet</PageCtlName>    <PageCtlCaption>Asset Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AccountDetails</PageCtlName>    <PageCtlCaption>AccountDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AcctLName</PageCtlName>    <PageCtlCaption>Account Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ADDRESS</PageCtlName>    <PageCtlCaption>Address</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AgentID</PageCtlName>    <PageCtlCaption>Agent ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ApplnLName</PageCtlName>    <PageCtlCaption>Nominee Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>AreaCd</PageCtlName>    <PageCtlCaption>Area Code</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BrId_SAM_tBrMst</PageCtlName>    <PageCtlCaption>Nominee Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CusAdd</PageCtlName>    <PageCtlCaption>HdnCusadd</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CusBrID</PageCtlName>    <PageCtlCaption>Customer BrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CusID</PageCtlName>    <PageCtlCaption>Customer/Folio NO</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DDCID</PageCtlName>    <PageCtlCaption>DDC ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DurationYrs</PageCtlName>    <PageCtlCaption>Duration in Years</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnBusnsDt</PageCtlName>    <PageCtlCaption>BusinessDate</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnMnuID</PageCtlName>    <PageCtlCaption>HdnMnuID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HdnRead</PageCtlName>    <PageCtlCaption>HdnRead</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IfExist</PageCtlName>    <PageCtlCaption>If Nominee Exist</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Initial</PageCtlName>    <PageCtlCaption>Initial</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsExpDt</PageCtlName>    <PageCtlCaption>Insurance Expiry Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsStDt</PageCtlName>    <PageCtlCaption>Insurance Start Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoanAcctNo</PageCtlName>    <PageCtlCaption>Loan Account No</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LoanDetails</PageCtlName>    <PageCtlCaption>LoanDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Loantype</PageCtlName>    <PageCtlCaption>Loan Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomAdd</PageCtlName>    <PageCtlCaption>HdnNomAdd</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeAdd</PageCtlName>    <PageCtlCaption>Nominee Address</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeDetails</PageCtlName>    <PageCtlCaption>Nominee Details</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomineeDetails</PageCtlName>    <PageCtlCaption>NomineeDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NominID</PageCtlName>    <PageCtlCaption>Nominee ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NominReln</PageCtlName>    <PageCtlCaption>Nominee Relationship</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NomRead</PageCtlName>    <PageCtlCaption>HdnNomRead</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Insurance Instance Entity</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyDetails</PageCtlName>    <PageCtlCaption>PolicyDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyID</PageCtlName>    <PageCtlCaption>Policy</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyNo</PageCtlName>    <PageCtlCaption>Policy No</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PolicyTypeID</PageCtlName>    <PageCtlCaption>Policy Type </PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PremAmount</PageCtlName>    <PageCtlCaption>Premium Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PremFreq</PageCtlName>    <PageCtlCaption>Premium Frequency</PageCtlCaption>  </Table>  <Table>    <PageCtlName>RepAgent</PageCtlName>    <PageCtlCaption>IsZalveno Agent</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SumAssured</PageCtlName>    <PageCtlCaption>Sum Assured</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Title</PageCtlName>    <PageCtlCaption>Title</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp when that method is called with an
    ''' empty function name.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function

End Class
