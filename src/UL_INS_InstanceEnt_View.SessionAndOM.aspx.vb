' Page-level helpers for a data-entry screen. They keep the MID|SCR|MPT|ACR query-string keys
' alive across postbacks, convert between checkbox state and "Y"/"N", clean database values, build
' client-script calls from the TBLOMTASK table, and move the screen's mode and key values between
' Session, ViewState and the form. The save, fetch and delete methods all follow the same round
' trip: copy the screen into the dataset, stamp evDateTime, send the serialised message through
' objOMan, parse the reply back into dsFlds, then call FnExecuteTask. Session entries are keyed by
' the screen code that FnInitScrSessions places in HdnPageQryStrVal, so FnGetItAction depends on
' that value already being built.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

#Region "Global Variable Declaration"

    ''Set the Delimeter which is used to club the fields

    ''1. Declare the Global Variable of System.Data.DataSet type
    ''2. This shall hold the data source for the screen

    ''3. Declare the variable for XMLMessage Class


    ''1. Declare the Global variable of Collection type based on the number of
    ''   XML message segments to support.
    ''2. The number of Class variable should be equal to the number of segments

    '' Child Page / Genaral Page identifier 
    ''1. Determines whether the Page to be displayed is CHILD / General
    ''2. Saved in the ViewState which persists on postback 
    ''3. Decided by the Query String value CHILD


#End Region


#Region "Page Hidden HTML Control Variable Declaration"


#End Region

#Region "Web controls"

#End Region

#Region "GFW Menu Functions Pre & Post Processing"

    ''' Declare the variable for OmClass Class

#End Region

#Region "GFW Miscellaneous Functions & Their Description"

    ''Keeps the query string values MID|SCR|MPT|ACR in the hidden field across postbacks
    Private Function FnInitScrSessions() As Object
        ' The result is "MID|SCR|MPT|ACR". Each part comes from the query string when it is
        ' non-empty, and otherwise from the same position of the value posted back. For example,
        ' ?MID=A&SCR=B&MPT=C&ACR=D gives "A|B|C|D", and a later postback with no query string
        ' rebuilds that same string from the saved copy.
        Try
            ' The old value is copied first because the hidden field is overwritten part by part
            ' while the fallbacks still have to read the previous contents.
            Dim StrPrevVal As String = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPrevVal, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrPrevVal, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrPrevVal, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                ' The last part has no trailing separator, so the string always has exactly four
                ' fields.
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrPrevVal, 4)
            End If

            ' HdnStrTag is only updated when the ACR part is non-empty, so an empty ACR leaves
            ' whatever tag was there before.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''Returns "Y" / "N" for the Checked state of a CheckBox
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        ' Ctrl is late-bound, so any control exposing a Checked property works; a control without
        ' one raises an exception at run time, which is rethrown.
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''Sets the Checked state of a CheckBox from "Y" / "N"
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String) As Object
        Try
            ' Only the exact value "Y" checks the box; "N", an empty string and any other value
            ' clear it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' DBNull becomes "" when the type name is "String" and 0 for the four numeric names, matched
    ''' after trimming and upper-casing. The value is then stripped of line breaks and trimmed, so
    ''' the result is text. For example, DBNull with " int32 " yields "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object) As Object
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            ' CRLF pairs are removed first, then lone CR and LF characters, so "a" & vbCrLf & "b"
            ' becomes "ab". This keeps values from breaking the one-call-per-line scripts built
            ' below.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region


#Region "GFW Style Functions"

    '1.Function Create to find whether call is for Child page or parent based on the query string CHILD value 
    Private Function FnVerifyChildPage() As Object
        Try
            ' A missing CHILD value means a general page. Any value other than YES or NO leaves
            ' IsChildPage as it was before it is copied into ViewState for later postbacks.
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch ex As Exception
            Throw
        End Try
    End Function

    '2.Repopulate Global variables
    '   Repopulating the Global variables holding the Values of State ,Actions
    '   iF call is made from Grid
    Private Function FnGetItAction() As Object
        Try
            ' The screen code is the second field of the hidden query-string value; it prefixes
            ' the Session keys so that entries belonging to different screens do not collide.
            Dim StrScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both PrntTlBarAXN and CALLED must be present. The toolbar action is written into
            ' evOprtnTag before the CALLED key string is applied through ProcRetKeyFldValFrmSes.
            If Not Session(StrScr & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScr & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", CStr(Session(StrScr & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(StrScr & "CALLED")))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each TBLOMTASK row with a non-empty CTLID adds one FnTaskGroupsProp call ended by CRLF, with
    ''' all flags lower-cased. For example, CTLID=txtA with ENABLE="Y" and the other flags empty
    ''' gives FnTaskGroupsProp('txtA','y','','','',''). With no qualifying rows, the string is never
    ''' assigned and the caller treats it as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim StrTaskGrp As String
        Try
            Dim IntUpper As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim IntCnt As Integer
            Dim StrClearCtl, StrCtlID, StrEnable, StrFocusCtl, StrReadOnly, StrRowHide, StrVisible As String
            For IntCnt = 0 To IntUpper
                Dim drTask As DataRow = dsFlds.Tables("TBLOMTASK").Rows(IntCnt)
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(drTask("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(drTask("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(drTask("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(drTask("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(drTask("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(drTask("CLEARCTL"), "String")))
                StrFocusCtl = Trim(FnChkDBNull(drTask("FOCUSTOCTRL"), "String"))
                If StrCtlID <> "" Then
                    StrTaskGrp = StrTaskGrp & "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf
                    ' FOCUSTOCTRL is only read from rows that name a control, and a later row
                    ' overwrites an earlier one, so the last non-empty value wins.
                    If StrFocusCtl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusCtl
                    End If
                End If
                drTask = Nothing
            Next
            Return StrTaskGrp
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The generated script is kept in ViewState in both branches. The Boolean passed to
    ''' ProcRegStartOMTask tells it whether an "OMTask" startup script is already registered. Focus
    ''' is only set when there is script, using the FocusToCtrl value in ViewState, which can
    ''' persist from an earlier request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet) As Object
        Try
            Dim StrTaskGrp As String = FnOMTaskGroupsProp(dsFlds)
            If StrTaskGrp <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTaskGrp
                    ProcRegStartOMTask(StrTaskGrp, False)
                Else
                    ViewState("OMTaskGroup") = StrTaskGrp
                    ProcRegStartOMTask(StrTaskGrp, True)
                End If
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(ViewState("FocusToCtrl")))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Page Specific Functions"

    ''' <summary>
    ''' This finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in the passed document with ResValue, then returns ResValue. If ResValue is
    ''' empty, the row is missing or it has no caption node, the document is untouched and strCaptn
    ''' is returned. For example, ResValue "Branch" for a row found returns "Branch"; with ResValue
    ''' "" it returns strCaptn.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnFound As Boolean
        Dim xmlNodes As System.Xml.XmlNodeList
        Dim xmlNode As System.Xml.XmlNode
        Try
            blnFound = False
            Dim StrXPath As String
            If ResValue <> Nothing Then
                StrXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrXPath)
                If Not IsNothing(xmlNode) Then
                    xmlNodes = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodes.Count > 0 Then
                        xmlNodes.Item(0).InnerText = ResValue
                        blnFound = True
                    End If
                End If
            End If
            If blnFound Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds "key|value" pairs separated by commas. For example, "BR|001,PRD|X"
    ''' sets Session("BR")="001" and Session("PRD")="X". Empty items and empty keys are skipped.
    ''' Text after a second "|" is ignored, and a pair with no "|" has no second element, so
    ''' indexing it raises an exception that is rethrown.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM() As Object
        Try
            Dim IntCnt, IntUpper As Integer
            Dim StrSessVals(), StrSessVal() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSessVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                IntUpper = StrSessVals.Length - 1
                For IntCnt = 0 To IntUpper
                    If StrSessVals(IntCnt) <> "" Then
                        ReDim StrSessVal(2)
                        StrSessVal = FnSplit(StrSessVals(IntCnt), "|")
                        If StrSessVal(0) <> "" Then
                            Session(StrSessVal(0)) = StrSessVal(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This uses the Visual Basic Split, so an empty Value gives a one-element array holding ""
    ''' rather than an empty array.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim StrArr() As String = Split(Value, Splitter)
            Return StrArr
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String) As Object
        Try
            Select Case CtlID
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' HdnDynTlBrChange holds a string whose first "#" part is a toolbar mode. On a normal call, it
    ''' is moved into ViewState("DynTlBar") and cleared when that mode differs from ToolTxt. When
    ''' called after an error message, the saved value is put back into the hidden field and cleared
    ''' from ViewState when its mode matches ToolTxt. For example, "M#..." with ToolTxt "A" is
    ''' saved, then restored later if ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False) As Object
        Try
            Dim StrDynTlBr(), StrDynTlBrVS() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrDynTlBr = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynTlBr(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrDynTlBrVS = Split(CStr(ViewState("DynTlBar")), "#")
                    If StrDynTlBrVS(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = CStr(ViewState("DynTlBar"))
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The text is passed to objTdll.FnXMLToDS and the columns of the first table are remapped to
    ''' element mapping, so GetXml writes each value as a child element instead of an attribute. A
    ''' blank input returns "" without any conversion.
    ''' </summary>
    Private Function FnChangeAttrib(ByVal HdnCtlName As String) As String
        Try
            Dim dsAttrib As DataSet
            Dim dcCol As DataColumn
            If Trim(HdnCtlName) <> "" Then
                dsAttrib = New DataSet
                dsAttrib = objTdll.FnXMLToDS(HdnCtlName, "")
                For Each dcCol In dsAttrib.Tables(0).Columns
                    dcCol.ColumnMapping = MappingType.Element
                Next
                HdnCtlName = dsAttrib.Tables(0).DataSet.GetXml()
            Else
                HdnCtlName = ""
            End If
            Return HdnCtlName
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The key string is split on StrSeperator. Parts 3, 4 and 5 fill TXTBrID, TXTPrdID and
    ''' TXTAcctID, and part 2 is the mode. Starting the loop at 3 means a shorter string fills only
    ''' the boxes it has parts for, so a four-part string sets TXTBrID alone, and parts beyond 5 are
    ''' ignored.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
        Dim IntCnt, IntUpper As Integer
        Dim StrKeys() As String
        Try
            StrKeys = Split(KeyWords, StrSeperator)
            IntUpper = StrKeys.Length - 1
            For IntCnt = 3 To IntUpper
                Select Case IntCnt
                    Case 3
                        TXTBrID.Text = StrKeys(3).ToString()
                    Case 4
                        TXTPrdID.Text = StrKeys(4).ToString()
                    Case 5
                        TXTAcctID.Text = StrKeys(5).ToString()
                End Select
            Next
            If StrKeys.Length > 2 Then
                ' Mode "C" is shown as "C" but runs the "M" toolbar actions. An empty mode becomes
                ' "Z". A key string without a mode part sets "Z" without running toolbar actions.
                Select Case StrKeys(2)
                    Case "C"
                        ToolTxt.Value = StrKeys(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrKeys(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' ParentPgAction takes the first letter of ViewState("OprtnTagTemp") when that is set, and
    ''' otherwise the first letter of evOprtnTag, with "G" stored as "N". For example, "GRID" gives
    ''' "N" and "MODIFY" gives "M". FnRetSessionVar reads this value back.
    ''' </summary>
    Public Function FnAsgnSessionVar() As Object
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(CStr(ViewState("OprtnTagTemp")), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(ViewState("OprtnTagTemp")), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When StrScrType is "V", the mode is forced to "V" whatever Session holds. Otherwise it is
    ''' restored from ParentPgAction, and a missing entry becomes an empty string. The mode is then
    ''' written to evOprtnTag and pushed into the dataset.
    ''' </summary>
    Public Function FnRetSessionVar() As Object
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = CStr(Session("ParentPgAction"))
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The order matters. FnAssignToDataset runs first so the screen's edits are inside the
    ''' message, and evDateTime is stamped as the date in Global_asax.DateFormat, two spaces, then
    ''' the time of day. The message goes to objOMan.FnSetToDB with blnAllowOverride as text.
    ''' </summary>
    Public Function FnSaveValues() As Object
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            ' Element 1 of the reply is parsed back into ColnEntVar and dsFlds, and element 0 is
            ' returned, so the reply needs at least two elements. FnExecuteTask runs after
            ' parsing, so it sees the reply data.
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This follows the same sequence as FnSaveValues, but sends the message to
    ''' objOMan.FnFetchFrmDB and returns element 0 of the reply.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The code is identical to FnRetValues, so the request differs only by what is already in
    ''' dsFlds and ColnEntVar when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is identical to FnRetValues; any difference in the fetched data comes from values set
    ''' in the dataset before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is identical to FnRetValues; it goes through FnFetchFrmDB with whatever state dsFlds
    ''' holds at the time of the call.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This follows the same sequence as FnSaveValues, but sends the message to
    ''' objOMan.FnDeleteFrmDB; the reply is parsed back into dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim StrRetVal() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            StrRetVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CStr(blnAllowOverride))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrRetVal(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
End Class
