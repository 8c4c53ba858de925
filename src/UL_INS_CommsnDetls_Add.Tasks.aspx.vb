' Runs a commission-details entry page: it switches which key and non-key controls are editable,
' and for the execute, print, UI-event and page-init actions it serialises ColnEntVar and dsFlds
' to XML, sends that to objOMan, and feeds the reply back through FuncGetXMLString. Every round
' trip ends in FnExecuteTask, which reads the evTaskName column. It emits a startup script that
' calls the client-side FnExecuteTasks once per task, then passes each task to
' FnExeCuteServerTasks on the server. FnXMLforCaption supplies a fixed table that maps control
' names to captions.
Imports System
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.Configuration
Imports System.Web.UI
Partial Class UL_INS_CommsnDetls_Add
Inherits System.Web.UI.Page
#Region " FnShowNonKeyFlds() "
    ''' <summary>
    ''' Passed to FuncGetXMLString after every round trip together with StrDetXmlSchema; neither is
    ''' read anywhere else in this file.
    ''' </summary>
    Private StrRtnErrMsg As String
    Private StrDetXmlSchema As String
    ''' <summary>
    ''' dsFlds and ColnEntVar are the pair that FuncSetXMLString turns into the outgoing XML and
    ''' that FuncGetXMLString receives with each reply.
    ''' </summary>
    Private dsFlds As System.Data.DataSet
    Private ColnEntVar() As Collection
    ''' <summary>
    ''' When True, FnShowNonKeyFlds disables every parent-form control whatever mode is asked for.
    ''' </summary>
    Private IsChildPage As Boolean
    Protected WithEvents TXTBrID As TTtext.FRW.TTtext

    ''' <summary>
    ''' Switches between key-entry mode and detail-entry mode. For example, ShwNonKeyflds = True on
    ''' a non-child page enables the parent's and this page's non-key controls, disables both sets
    ''' of key controls, and focuses the first non-key control.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' A child page locks all four parent control groups, so only this page's own controls
            ' follow the flag.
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

            ' This page's own controls always follow the flag, with key controls set to the
            ' opposite of non-key controls.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Focus moves only when IsSetFocus is True, and it goes to whichever group was just
            ' enabled.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            ' A bare Throw rethrows the same exception with its stack trace, so this Try adds no
            ' handling; the same holds for every Catch in this file.
            Throw
        End Try
    End Function
#End Region

#Region " Set Focus to First Key Control "
    Public Function FnFocusToFirstKCtl()
        Try
            'This is used to set focus to first key field (text box without lookup image)

            If IsChildPage = True Then
                ' Both branches behave the same: focus goes to TXTBrID only if it is enabled, and
                ' otherwise SetFocus is not called.
                If TXTBrID.Enabled = True Then SetFocus("TXTBrID")
            Else
                If TXTBrID.Enabled = True Then SetFocus("TXTBrID")
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Execute Button Click Event "
    ''' <summary>
    ''' Save round trip. The return value is strError(0) from FnSetToDB, and the reply XML in
    ''' strError(1) is fed back into the page fields before task processing.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim strError As String()
            ' Runs before the timestamp and the serialisation, so the outgoing XML reflects
            ' whatever it assigns; FnPageInitFuncs skips this step.
            FnAssignToDataset()

            ' Stamps evDateTime as the date in Global_asax.DateFormat, two spaces, then TimeSpan
            ' text such as "14:05:09.1234567". The False argument is passed as is to
            ' FnChangeColValues.
            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, False)

            ' FnSetToDB returns an array: index 1 holds the reply XML and index 0 holds the value
            ' returned to the caller.
            strError = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strError(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = strError(0)

            'This function is to check the Sudden changes for synchronization purpose
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Print Button Click Event "
    ''' <summary>
    ''' Same sequence and the same FnSetToDB call as FnExecuteValues; only the name of the function
    ''' differs.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Dim strError As String()
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, False)

            strError = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strError(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = strError(0)

            'This function is to check the Sudden changes for synchronization purpose
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " UI events exposed as PageMethods"
    ''' <summary>
    ''' Same as the save round trip, except the control and event names go to FnCallFrmUIEvent so
    ''' the server side can handle that specific UI event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strError As String()
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, False)

            strError = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strError(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = strError(0)

            'This function is to check the Sudden changes for synchronization purpose
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " PageInitFuncs as PageMethods (called from Init() "
    ''' <summary>
    ''' Page-initialisation round trip. Unlike the other three actions it does not call
    ''' FnAssignToDataset, so the XML is built from ColnEntVar and dsFlds exactly as they stand.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim strError As String()

            FnChangeColValues("evDateTime", Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, False)

            strError = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strError(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = strError(0)

            'This function is to check the Sudden changes for synchronization purpose
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Execute Server Tasks from FnExecuteTasks() "
    ''' <summary>
    ''' Splits a "|"-separated task list. With FnName "FnExecuteTasks", the input "A|B" returns
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName each task is passed to
    ''' FnExeCuteServerTasks instead.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrTaskList() As String
            Dim StrVal As String
            Dim i, intTotTasks As Integer

            StrTaskList = Split(Value, "|")
            intTotTasks = StrTaskList.Length - 1
            For i = 0 To intTotTasks
                ' StrVal starts as Nothing and VB concatenation treats it as "", so in the
                ' server-side branch the function returns Nothing.
                If FnName <> "" Then
                    StrVal = StrVal & FnName & "('" & StrTaskList(i) & "');"
                Else
                    FnExeCuteServerTasks(StrTaskList(i))
                End If
            Next
            Return StrVal
        Catch
            Throw
        End Try
    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
#End Region

#Region " Execute Task Group "
    ''' <summary>
    ''' Runs the task group named in evTaskName after a round trip. It queues one client-side call
    ''' per task, runs the same tasks on the server, then writes the column values back to storage.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' Kept in ViewState so the task list read after this round trip stays available to the
            ' page across postbacks.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim ScriptString As String
            ' An empty task name skips everything, including AsgnEntColintoStorage.
            If ViewState("ScrTaskName") <> "" Then
                ScriptString = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' The two script keys differ, so the IsFromPB call and the normal call do not
                ' collide. A second registration under the same key in one request is ignored.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", ScriptString)
                Else
                    Page.RegisterStartupScript("DefaultExecuteTask", ScriptString)
                End If

                ' The same list is split again, this time with an empty FnName, so each task goes
                ' to FnExeCuteServerTasks after the client script has been queued.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                'This is used to write the assigned column values back to HiddenField. 
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Get Details XML Schema for Creating Details Table Dynamically during Browse "
    ''' <summary>
    ''' Fixed DETAIL document with one Table element per control, each pairing PageCtlName with its
    ''' display caption and sorted by control name. Some captions, such as BusnsDate and OprBrID,
    ''' repeat the control name unchanged.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>" & _
                                "  <Table>" & _
                                "    <PageCtlName>AcctID</PageCtlName>" & _
                                "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>BrID</PageCtlName>" & _
                                "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>BusnsDate</PageCtlName>" & _
                                "    <PageCtlCaption>BusnsDate</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>BusnsDt</PageCtlName>" & _
                                "    <PageCtlCaption>Business Date</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>ChqDt</PageCtlName>" & _
                                "    <PageCtlCaption>Cheque Date</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>ChqNo</PageCtlName>" & _
                                "    <PageCtlCaption>Cheque No.</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>CommAmt</PageCtlName>" & _
                                "    <PageCtlCaption>Commision Amount</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>DisbDt</PageCtlName>" & _
                                "    <PageCtlCaption>Distributed Date</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>DisbToBr</PageCtlName>" & _
                                "    <PageCtlCaption>Distributed To Branch</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>GrdCommsn</PageCtlName>" & _
                                "    <PageCtlCaption>GrdCommsn</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>InsCmpID</PageCtlName>" & _
                                "    <PageCtlCaption>Insurance Company</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>LstPremAmt</PageCtlName>" & _
                                "    <PageCtlCaption>Last Premium Amount</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>LstPremDt</PageCtlName>" & _
                                "    <PageCtlCaption>Last Premium Date</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>NewOprBDate</PageCtlName>" & _
                                "    <PageCtlCaption>NewOprBDate</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>OprBrID</PageCtlName>" & _
                                "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PGCaption</PageCtlName>" & _
                                "    <PageCtlCaption>Insurance Commission</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PolicyDescr</PageCtlName>" & _
                                "    <PageCtlCaption>Policy Name</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PolicyNo</PageCtlName>" & _
                                "    <PageCtlCaption>Policy No.</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PrdID</PageCtlName>" & _
                                "    <PageCtlCaption>Product ID</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PremAmount</PageCtlName>" & _
                                "    <PageCtlCaption>Premium Amount</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>PremFreq</PageCtlName>" & _
                                "    <PageCtlCaption>Premium Frequency</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>Remarks</PageCtlName>" & _
                                "    <PageCtlCaption>Remarks</PageCtlCaption>" & _
                                "  </Table>" & _
                                "  <Table>" & _
                                "    <PageCtlName>SumAssured</PageCtlName>" & _
                                "    <PageCtlCaption>Sum Assured</PageCtlCaption>" & _
                                "  </Table>" & _
                                "</DETAIL>"
        Catch
            Throw
        End Try

    End Function
#End Region

End Class
