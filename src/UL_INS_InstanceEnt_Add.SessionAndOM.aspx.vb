' Code-behind helpers for a page that edits one instance record. Query-string values are kept in a
' pipe-joined hidden field that survives postbacks, and its second part keys the Session entries
' that carry a parent screen's action and key fields to this page. Rows of a TBLOMTASK table
' become startup JavaScript calls that set each control's enabled, visible, read-only and clear
' state. The record itself moves through a column collection and dataset that are serialized to
' XML for objOMan calls and refilled from the returned XML.
Imports System
Imports System.Xml
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW
Imports Microsoft.VisualBasic

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

   ''' <summary>
   ''' Rebuilds HdnPageQryStrVal as four pipe-joined parts in the order MID, SCR, MPT, ACR. Each
   ''' part comes from the query string when present, else from the same position of the previous
   ''' hidden value. For example, a request with only MID=5 over an old value "4|A|B|C" gives
   ''' "5|A|B|C". The old value is copied to strTemp first because the field is overwritten while it
   ''' is still being read.
   ''' </summary>
   Private Function FnInitScrSessions() As Object
       Try
           Dim strTemp As String
           strTemp = HdnPageQryStrVal.Value
           'Page's Query String Values
           If Request.QueryString("MID") <> "" Then
               HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
           Else
               HdnPageQryStrVal.Value = FnRetPageHdnVal(strTemp, 1) & "|"
           End If

           If Request.QueryString("SCR") <> "" Then
               HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
           Else
               HdnPageQryStrVal.Value += FnRetPageHdnVal(strTemp, 2) & "|"
           End If

           If Request.QueryString("MPT") <> "" Then
               HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
           Else
               HdnPageQryStrVal.Value += FnRetPageHdnVal(strTemp, 3) & "|"
           End If
           ' The last part gets no trailing pipe, so the hidden value always holds exactly four
           ' parts.
           If Request.QueryString("ACR") <> "" Then
               HdnPageQryStrVal.Value += Request.QueryString("ACR")
           Else
               HdnPageQryStrVal.Value += FnRetPageHdnVal(strTemp, 4)
           End If
           ' HdnStrTag is updated only when the fourth part is non-empty, so an empty ACR keeps
           ' its earlier tag.
           If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
               HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Reads Checked through late binding, so any control with a Checked property works; the result
   ''' is the "Y"/"N" flag form used for stored values.
   ''' </summary>
   Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
       Try
           If Ctrl.Checked = True Then
               Return "Y"
           Else
               Return "N"
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Only an exact "Y" checks the control; "y", an empty string or any other value unchecks it.
   ''' </summary>
   Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
       Try
           If CtrlValue = "Y" Then
               Ctrl.Checked = True
           Else
               Ctrl.Checked = False
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' DBNull becomes "" for the String type and 0 for the listed numeric types; other type names
   ''' leave the value unchanged. Line breaks are then removed and the text trimmed, so "A" CrLf "B
   ''' " becomes "AB" and a numeric 0 comes back as the string "0".
   ''' </summary>
   Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
       'Function to check any NULL values populated from DATABASE.
       Try
           Select Case UCase(Trim(StrType))
               Case UCase("String")
                   If IsDBNull(strValue) = True Then
                       strValue = ""
                   End If
               Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                   If IsDBNull(strValue) = True Then
                       strValue = 0
                   End If
           End Select

           ' CrLf pairs go first, then stray Cr and Lf characters, so no line-break character of
           ' any kind survives.
           strValue = Replace(strValue, ControlChars.CrLf, "")
           strValue = Replace(strValue, ControlChars.Cr, "")
           strValue = Replace(strValue, ControlChars.Lf, "")

           Return Trim(strValue)
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' CHILD=YES sets the flag and CHILD=NO or no CHILD clears it; any other value keeps the current
   ''' IsChildPage. Saving it to ViewState keeps it for postbacks that lack the query string.
   ''' </summary>
   Private Function FnVerifyChildPage()
       Try
           If Request.QueryString("CHILD") Is Nothing Then
               IsChildPage = False
           ElseIf Request.QueryString("CHILD") = "YES" Then
               IsChildPage = True
           ElseIf Request.QueryString("CHILD") = "NO" Then
               IsChildPage = False
           End If
           ViewState("IsChildPage") = IsChildPage
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Uses the SCR part of the hidden query value as a Session key prefix, so FnInitScrSessions
   ''' must run first. The parent's toolbar action and key string are applied only when both Session
   ''' entries exist.
   ''' </summary>
   Private Function FnGetItAction()
       Try
           Dim strCALLED As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

           If Not Session(strCALLED & "PrntTlBarAXN") Is Nothing Then
               If Not Session(strCALLED & "CALLED") Is Nothing Then
                   FnChangeColValues("evOprtnTag", Session(strCALLED & "PrntTlBarAXN"), False)
                   ProcRetKeyFldValFrmSes(Session(strCALLED & "CALLED"))
               End If
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Emits one FnTaskGroupsProp(...) JavaScript line for each TBLOMTASK row with a non-empty
   ''' CTLID. The flag columns are lowercased and the control name keeps its case. A row with CTLID
   ''' TXTBrID and ENABLE "True" gives "FnTaskGroupsProp('TXTBrID','true',...)". With no such rows
   ''' the string is never assigned, and the caller's &lt;&gt; "" test treats it as empty.
   ''' </summary>
   Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
       Try
           Dim intRowCnt As Integer
           Dim CtlRow As DataRow

           Dim StrRtnJScript As String
           Dim strCtlName As String
           Dim strCtlStat As String
           Dim strCtlFocus As String
           Dim strClearCTL, strCtlRowHide, strCtlHide, strCtlReadOnly As String

           For intRowCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
               CtlRow = dsFlds.Tables("TBLOMTASK").Rows(intRowCnt)
               strCtlName = ""
               'Taking the Control name.
               strCtlName = Trim(FnChkDBNull(CtlRow("CTLID"), "String"))
               'Taking the Control Status (Enabled or Disabled)
               strCtlStat = LCase(Trim(FnChkDBNull(CtlRow("ENABLE"), "String")))
               'Taking the Control Display status (Visible or Invisible)
               strCtlHide = LCase(Trim(FnChkDBNull(CtlRow("VISIBLE"), "String")))
               'Taking the Control ReadOnly status
               strCtlReadOnly = LCase(Trim(FnChkDBNull(CtlRow("READONLY"), "String")))
               'Status of Setting ROWHIDE Property
               strCtlRowHide = LCase(Trim(FnChkDBNull(CtlRow("ROWHIDE"), "String")))
               'Clear Control content Property
               strClearCTL = LCase(Trim(FnChkDBNull(CtlRow("CLEARCTL"), "String")))
               'Taking the Control to Focus.
               strCtlFocus = Trim(FnChkDBNull(CtlRow("FOCUSTOCTRL"), "String"))

               If strCtlName <> "" Then
                   StrRtnJScript &= "FnTaskGroupsProp('" & strCtlName & "','" & strCtlStat _
                                   & "','" & strCtlHide & "','" & strCtlReadOnly & "','" & strCtlRowHide & "','" & strClearCTL & "')" & vbNewLine
                   ' When several rows name a focus control, the last one read is kept in
                   ' ViewState.
                   If strCtlFocus <> "" Then
                       ViewState("FocusToCtrl") = strCtlFocus
                   End If
               End If
               CtlRow = Nothing
           Next
           Return StrRtnJScript
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' The script is stored in ViewState either way. The call passes True only when a startup script
   ''' under the OMTask key is already registered in this request.
   ''' </summary>
   Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
       Try
           'Setting control properties depending in Online Maintenance Screen
           'assigned task
           Dim StrJScriptFndType As String = FnOMTaskGroupsProp(dsFlds)
           If StrJScriptFndType <> "" Then
               If Not IsStartupScriptRegistered("OMTask") Then
                   ViewState("OMTaskGroup") = StrJScriptFndType
                   ProcRegStartOMTask(StrJScriptFndType)
               Else
                   ViewState("OMTaskGroup") = StrJScriptFndType
                   ProcRegStartOMTask(StrJScriptFndType, True)
               End If
               ' ViewState may still hold a focus control from an earlier postback, which is then
               ' focused again whenever a script is built.
               If ViewState("FocusToCtrl") <> Nothing Then
                   SetFocus(CStr(ViewState("FocusToCtrl")))
               End If
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Finds the DETAIL/Table element whose PageCtlName equals StrName and writes ResValue into its
   ''' first PageCtlCaption, changing xmlDoc in place. A null or empty ResValue, or no matching
   ''' element, leaves the document untouched and returns strCaptn unchanged.
   ''' </summary>
   Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, _
                               ByVal StrName As String, ByVal ResValue As String) As String
       Try
           Dim BlnFndCtl As Boolean = False
           If ResValue <> Nothing Then
               Dim StrXPath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
               Dim xNode As XmlNode = xmlDoc.SelectSingleNode(StrXPath)
               If Not IsNothing(xNode) Then
                   Dim valueNodes As XmlNodeList = xNode.ParentNode.SelectNodes("PageCtlCaption")
                   If valueNodes.Count > 0 Then
                       valueNodes.Item(0).InnerText = ResValue
                       BlnFndCtl = True
                   End If
               End If
           End If
           If BlnFndCtl = True Then
               Return ResValue
           Else
               Return strCaptn
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' evOMSessionValue holds comma-separated key|value pairs; "A|1,B|2" sets Session("A") to "1"
   ''' and Session("B") to "2". Empty entries, such as one after a trailing comma, and pairs with an
   ''' empty key are skipped.
   ''' </summary>
   Private Function FnAssgnSessValFrmOM() As Object
       Try
           If FnRtnColValue("evOMSessionValue") <> "" Then
               Dim StrSplitCol() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
               Dim intLoopCnt, intLoopLen As Integer
               intLoopLen = StrSplitCol.Length - 1
               For intLoopCnt = 0 To intLoopLen
                   If StrSplitCol(intLoopCnt) <> "" Then
                       ' The fixed-size array declared here is replaced by the array that FnSplit
                       ' returns.
                       Dim StrSplitChar(0 To 2) As String
                       StrSplitChar = FnSplit(StrSplitCol(intLoopCnt), "|")
                       If StrSplitChar(0) <> "" Then
                           Session(StrSplitChar(0)) = StrSplitChar(1)
                       End If
                   End If
               Next
           End If
       Catch
           Throw
       End Try
   End Function

   Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
       Try
           Return Split(Value, Splitter)
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Only CBOPremFreq and CBOTitle are refilled, with the list keys "premium" and "Title"; any
   ''' other control ID does nothing.
   ''' </summary>
   Private Function FnCtlSpecTasks(ByVal CtlID As String)
       Try
           Select Case CtlID
               Case "CBOPremFreq"
                   FnFillcombo(CBOPremFreq, "premium")
               Case "CBOTitle"
                   FnFillcombo(CBOTitle, "Title")
           End Select
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' HdnDynTlBrChange holds an action code before the first "#". On a normal call, a value whose
   ''' action differs from the current ToolTxt is parked in ViewState and the field is cleared. On a
   ''' call from an error message, the parked value is put back only if its action matches ToolTxt
   ''' again, and the parked copy is then cleared.
   ''' </summary>
   Private Function FnRecModifyStatus(Optional IsFrmErrMsg As Boolean = False)
       Try
           If Not IsFrmErrMsg Then
               If HdnDynTlBrChange.Value <> "" Then
                   Dim StrGetVal() As String = Split(HdnDynTlBrChange.Value, "#")
                   If StrGetVal(0) <> ToolTxt.Value Then
                       ViewState("DynTlBar") = HdnDynTlBrChange.Value
                       HdnDynTlBrChange.Value = ""
                   End If
               End If
           Else
               If ViewState("DynTlBar") <> "" Then
                   Dim StrGetVal() As String = Split(ViewState("DynTlBar"), "#")
                   If StrGetVal(0) = ToolTxt.Value Then
                       HdnDynTlBrChange.Value = ViewState("DynTlBar")
                       ViewState("DynTlBar") = ""
                   End If
               End If
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' evDateTime is stamped before the column collection is serialized, so the list request carries
   ''' the current time.
   ''' </summary>
   Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
       Try
           Dim dsCmb As DataSet
           Dim strSelected As String = "<Select>"
           Dim strValSelected As String = ""
           Dim intLoop As Integer
           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())

           dsCmb = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)))

           ' The selected value is saved before Items.Clear, which would otherwise lose it.
           If Not IsNothing(ctrlName.SelectedItem) Then
               strSelected = ctrlName.SelectedItem.Text
               strValSelected = ctrlName.SelectedItem.Value
           End If
           ctrlName.Items.Clear()
           ' The "<Select>" entry with an empty value is always first, so an empty result still
           ' leaves one item.
           ctrlName.Items.Add(New ListItem("<Select>", ""))
           Dim dt As DataTable
           If dsCmb.Tables.Count > 0 Then
               dt = dsCmb.Tables(0)
               If dt.Rows.Count > 0 Then
                   For intLoop = 0 To dt.Rows.Count - 1
                       ' With two or more columns, the first is the text and the second the value;
                       ' with a single column, it serves as both.
                       If dt.Columns.Count > 1 Then
                           ctrlName.Items.Add(New ListItem(dt.Rows(intLoop).Item(0), dt.Rows(intLoop).Item(1)))
                       Else
                           ctrlName.Items.Add(New ListItem(dt.Rows(intLoop).Item(0), dt.Rows(intLoop).Item(0)))
                       End If
                   Next
               End If
               dt = Nothing
           End If

           ' The earlier value is selected again if it is still in the reloaded list; otherwise
           ' the list shows its first item.
           Dim objPrevItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strValSelected, "String"))
           If Not IsNothing(objPrevItem) Then objPrevItem.Selected = True
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Loads the XML text into a DataSet and maps every column of its first table as an element, so
   ''' GetXml writes values that arrived as attributes as child elements instead. Blank input
   ''' returns "" without parsing.
   ''' </summary>
   Private Function FnChangeAttrib(ByVal HdnCtlName As String) As String
       Try
           Dim dsHdnCTLVal As DataSet
           If Trim(HdnCtlName) <> "" Then
               dsHdnCTLVal = New DataSet
               dsHdnCTLVal = objTdll.FnXMLToDS(HdnCtlName)
               Dim Dc As DataColumn
               For Each Dc In dsHdnCTLVal.Tables(0).Columns
                   Dc.ColumnMapping = MappingType.Element
               Next
               HdnCtlName = dsHdnCTLVal.Tables(0).DataSet.GetXml()
           Else
               HdnCtlName = ""
           End If

           Return HdnCtlName
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' KeyWords is split on StrSeperator. Parts 3 to 5 fill TXTBrID, TXTPrdID and TXTAcctID, and
   ''' part 2 is the toolbar action. Parts beyond 5 are ignored, and a key string with only four
   ''' parts leaves TXTAcctID untouched. For parts x, y, C, 01, P1, TXTBrID gets 01, TXTPrdID gets
   ''' P1, ToolTxt is set to C and the toolbar runs action M.
   ''' </summary>
   Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
       'This function is used to split the session variables also use to recall 
       'when user navigate from parent to child.
       Try
           Dim strPrsKeyValues() As String = Split(KeyWords, StrSeperator)
           Dim cnt As Integer
           Dim ArrLength As Integer
           ArrLength = strPrsKeyValues.Length - 1
           For cnt = 3 To ArrLength
               Select Case cnt
                   Case 3
                       TXTBrID.Text = strPrsKeyValues(3).ToString()
                   Case 4
                       TXTPrdID.Text = strPrsKeyValues(4).ToString()
                   Case 5
                       TXTAcctID.Text = strPrsKeyValues(5).ToString()
               End Select
           Next

           If strPrsKeyValues.Length > 2 Then
               Select Case strPrsKeyValues(2)
                   ' Action C keeps C in ToolTxt but runs the toolbar as M.
                   Case "C"
                       ToolTxt.Value = strPrsKeyValues(2)
                       FnToolbarActions("M", True)
                   Case ""
                       ToolTxt.Value = "Z"
                       FnToolbarActions("Z", True)
                   Case Else
                       ToolTxt.Value = strPrsKeyValues(2)
                       FnToolbarActions(ToolTxt.Value, True)
               End Select
           Else
               ' With no action part in KeyWords, the action falls back to Z without running
               ' toolbar actions.
               ToolTxt.Value = "Z"
           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Saves the first letter of the operation tag into Session("ParentPgAction") for
   ''' FnRetSessionVar to restore later. A stored temporary tag wins over the evOprtnTag column, and
   ''' G is saved as N. An empty ViewState string compares equal to Nothing in VB, so it falls
   ''' through to the column.
   ''' </summary>
   Public Function FnAsgnSessionVar()
       Try
           If ViewState("OprtnTagTemp") <> Nothing Then
               If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                   Session("ParentPgAction") = "N"
               Else
                   Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
               End If
           Else
               If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                   Session("ParentPgAction") = "N"
               Else
                   Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
               End If

           End If
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Screen type V always restores V. Any other type takes the parent action saved by
   ''' FnAsgnSessionVar, which is then written to evOprtnTag and pushed into the dataset.
   ''' </summary>
   Public Function FnRetSessionVar()
       Try
           If StrScrType = "V" Then
               ToolTxt.Value = "V"
           Else
               ToolTxt.Value = Session("ParentPgAction")
           End If
           FnChangeColValues("evOprtnTag", ToolTxt.Value)
           FnAssignToDataset()
       Catch
           Throw
       End Try
   End Function

#Region "DB Operations"
   ''' <summary>
   ''' Copies the page into the dataset, stamps evDateTime, then sends the serialized XML to
   ''' objOMan.FnSetToDB. Element 1 of the reply is parsed back into ColnEntVar and dsFlds, and
   ''' element 0 is the return value. This order matters: the stamp must exist before serialization,
   ''' and FnExecuteTask runs on the refreshed data.
   ''' </summary>
   Public Function FnSaveValues()
       Try
           Dim StrFuncRtnValue() As String

           FnAssignToDataset()

           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())
           StrFuncRtnValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
           FnSaveValues = StrFuncRtnValue(0)
           FnExecuteTask()
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Same steps as FnSaveValues but fetches through FnFetchFrmDB. What is read depends only on the
   ''' column values, such as evOprtnTag, held when the call is made.
   ''' </summary>
   Public Function FnRetValues() As String
       Try
           Dim StrFuncRtnValue() As String

           FnAssignToDataset()

           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())
           StrFuncRtnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
           FnRetValues = StrFuncRtnValue(0)
           FnExecuteTask()
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' The body is the same as FnRetValues, so which records come back depends on the column values
   ''' set before the call.
   ''' </summary>
   Public Function FnGetUnauthorised() As String
       Try
           Dim StrFuncRtnValue() As String

           FnAssignToDataset()
           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())
           StrFuncRtnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
           FnGetUnauthorised = StrFuncRtnValue(0)
           FnExecuteTask()
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Same fetch sequence as FnRetValues; only the column values in place at call time change the
   ''' request.
   ''' </summary>
   Public Function FnGetHistoryValues() As String
       Try
           Dim StrFuncRtnValue() As String

           FnAssignToDataset()
           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())
           StrFuncRtnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
           FnGetHistoryValues = StrFuncRtnValue(0)
           FnExecuteTask()
       Catch
           Throw
       End Try
   End Function

   ''' <summary>
   ''' Same fetch sequence as FnRetValues; the reply refills ColnEntVar and dsFlds before
   ''' FnExecuteTask runs.
   ''' </summary>
   Public Function FnGetDraftValues() As String
       Try
           Dim StrFuncRtnValue() As String

           FnAssignToDataset()
           FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString())
           StrFuncRtnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrFuncRtnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
           FnGetDraftValues = StrFuncRtnValue(0)
           FnExecuteTask()
       Catch
           Throw
       End Try
   End Function

#End Region

End Class
