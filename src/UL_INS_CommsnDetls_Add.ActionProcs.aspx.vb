' Handles the toolbar actions of an insurance commission entry page, along with the client
' scripts, child menu and captions those actions need. Each action handler calls a data function
' and treats the result "-1" as the go-ahead. On that result it reloads the controls with
' FnRetriveFromDs and prepends the current ToolTxt action to HdnDynTlBrChange. It also sets the
' ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction reads on a later call to
' decide which controls to wipe. Any other result is shown through FnShowMsgPage using ToolTxt.
' Startup scripts are registered under fixed keys (focus, OpenReport, OMTask and others), so
' checks such as ProcClearAction's one on "focus" depend on which handlers ran earlier in the same
' request.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Xml
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the header from positions 1 to 3 of HdnPageQryStrVal and from session values; with
    ''' bank "X" and branch "Y" the bank cell reads "X-Y", and user "u1" with role "R" gives
    ''' "u1[R]".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace intact, and every
            ' handler below follows the same pattern.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves a draft; the late-bound comparison of the Object result with "-1" decides the branch.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnSaveValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The current action code is put in front of the existing value, so ToolTxt "F"
                ' with an existing "X" gives "F#X".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Both flags are set to True so that the next ProcClearAction wipes key and
                ' non-key controls once the draft is saved.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values, then leaves both clear flags False so the loaded values survive a
    ''' later ProcClearAction, and moves focus to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnGetHistoryValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            ' The first argument is False here where the draft fetch below passes True; that
            ' difference is the only thing separating how non-key fields are shown by the two
            ' fetches.
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a saved draft for further editing; it is the same as the history fetch except for the
    ''' first FnShowNonKeyFlds argument and the absence of a focus move.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnGetDraftValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads unauthorised records and, unlike the history and draft fetches, also disables key and
    ''' sub-key controls, so the loaded record's key cannot be changed while it is reviewed.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnGetUnauthorised()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The approve, reject and confirm handlers share FnSaveValues and differ only in the code
    ''' passed to FnShowMsgPage: "AP", "R" or "CN".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnSaveValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnSaveValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcConfirmAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnSaveValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the save-based handlers, a "-1" result here neither reloads the dataset nor changes
    ''' the toolbar string or the clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnExecuteValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On a "-1" result the report address comes from the URL column of the first TBLCONTROLDEF row
    ''' in dsFlds. If that table has no rows the lookup raises an exception, which is rethrown.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim vFnRetVal As Object
            Dim drow As DataRow
            vFnRetVal = FnPrintValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                drow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CType(drow("URL"), String))
                drow = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The clear flags are left as earlier actions set them, so what the next ProcClearAction wipes
    ''' depends on the action that ran before the delete.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnDeleteValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to a blank state: parent-frame controls only on a top-level page, then the
    ''' status bar texts and their ev* columns.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            ' Hides the child menu that ProcChildMenu may have shown.
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the per-screen toolbar action held in session; with screen id "S01" the key is
            ' "S01PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' A flag that was never set is Nothing, which compares unequal to True, so on a first call
    ''' nothing but the dataset is cleared.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' Focus moves to the first control only when no "focus" script has been registered
                ' in this request, so a SetFocus call made earlier wins.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then FnClearParentFrmCtls()
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()
            End If
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens a record for editing through FnRetValues and enables its non-key fields.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim vFnRetVal As Object
            vFnRetVal = FnRetValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' A modified record adds the segment "D|Y:" after the action code, so ToolTxt "M" with
            ' existing "X" gives "M#D|Y:X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y" & ":" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' HDNDisableAll set to "Y" turns the edit into a read-only display while the buttons
            ' stay enabled.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new entry after FnRetValues succeeds, keeping the key fields and marking only the
    ''' non-key fields for the next clear.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim vFnRetVal As Object

            vFnRetVal = FnRetValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' Non-key controls are emptied before FnRetriveFromDs runs, so values from a
            ' previously shown record do not carry into the new one.
            If IsChildPage = False Then FnClearParentFrmCtls()
            FnClearCtls()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens another page in place of this one, carrying positions 1 to 4 of HdnPageQryStrVal
    ''' onward as query parameters.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim vFnRetVal As Object
            Dim vCMenuId, vCScreenId, vCMenuPath, vCScreenDocPath As String
            vCMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            vCScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            vCMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            vCScreenDocPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            vFnRetVal = FnRetValues()
            If vFnRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the redirect path was taken, with "N" on failure and
                ' "Y" below.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            ' Entity columns and dsFlds are stored before the redirect because the target page
            ' runs in a new request and can only read them from storage.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' With StrOpenPageName "P.aspx", doc path "D", menu "M1", screen "S1", path "A",
                ' type "Y" and a child page, the target is
                ' "P.aspx?ACR=D&MID=M1&SCR=S1&MPT=A&SCRTYP=Y&CHILD=YES". Passing False stops
                ' Redirect from ending the response, so the code after this call still runs.
                Response.Redirect(StrOpenPageName + "?ACR=" + vCScreenDocPath + "&MID=" + vCMenuId + "&SCR=" + vCScreenId + "&MPT=" + vCMenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + vCScreenDocPath + "&MID=" + vCMenuId + "&SCR=" + vCScreenId + "&MPT=" + vCMenuPath + "&SCRTYP=" + StrScrType, False)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the view action "V", rebuilds the toolbar for it and shows the record with every
    ''' control disabled except the buttons.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the screen type in order: the ViewState value if present, otherwise "Y" when a child
    ''' page exists, otherwise "N". It then registers a script that rebuilds the client toolbar for
    ''' that type.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrTbarAction As String
            ' This local hides the member of the same name used by ProcMainPgOpenAction, so the
            ' value chosen here reaches only HdnScrType and the script.
            Dim StrScrType As String
            If (ViewState("ScrType") <> Nothing) Then
                StrScrType = ViewState("ScrType")
            ElseIf (blnHasChildPage = True) Then
                StrScrType = "Y"
            Else
                StrScrType = "N"
            End If
            HdnScrType.Value = Trim(StrScrType)
            StrTbarAction = "<SCRIPT language='javascript'>" + "objTB.Build('" + Trim(StrScrType) + "');objTB.fnChangeTBBtn('" + Trim(StrScrType) + "');" + "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrTbarAction)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The script focuses the element only if it is not disabled. Because RegisterStartupScript
    ''' keeps the first script registered under a key, a second SetFocus in the same request has no
    ''' effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            Dim strTBMod As String = "<SCRIPT language='javascript'>" + "if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};" + "</SCRIPT>"

            RegisterStartupScript("focus", strTBMod)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The task group text is used as the whole script body. Its two keys let one OM task script
    ''' and one default script run in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrOMTask As String = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrOMTask)
            Else
                RegisterStartupScript("DefaultOMTask", StrOMTask)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the seven control-behaviour columns in every TBLOMTASK row while keeping the rows
    ''' themselves; with an empty table vMaxI is -1 and the loop does not run.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            Dim vMaxI As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For i = 0 To vMaxI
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

    ''' <summary>
    ''' Copies captions from the view into the XML document by matching control names.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim vCStr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
        Try
            Dim NosOfRows, i As Integer

            Dim xmlSelectNode As XmlNode
            Dim vCXmlStr As String
            Dim xmlSelectNodeLst As XmlNodeList
            NosOfRows = DView.Count - 1
            For i = 0 To NosOfRows
                ' The screen id and one separator character are stripped from the name; with
                ' screen "S01" and Name "S01_BrID", Mid starts at position 5 and yields "BrID".
                ' Names with no matching PageCtlName node are skipped.
                vCXmlStr = "DETAIL/Table[PageCtlName='" + Mid(DView.Item(i)("Name"), vCStr.Length + 2) + "']/PageCtlName"
                xmlSelectNode = xmlDoc.SelectSingleNode(vCXmlStr)
                If Not IsNothing(xmlSelectNode) Then
                    xmlSelectNodeLst = xmlSelectNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlSelectNodeLst.Count > 0 Then
                        ' Only the first PageCtlCaption beside the matched name is overwritten.
                        xmlSelectNodeLst.Item(0).InnerText = DView.Item(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds a nested XML child menu from the tables returned by FnGetChildMnuDetl and binds it to
    ''' Xml2.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsmenubar As DataSet = New DataSet()
            Dim dr As DataRelation
            Dim i, tcount As Integer
            Dim StrMID, xmlString As String
            Dim resultDoc As XmlDocument = New XmlDocument()
            ' A missing MID parameter is Nothing, which VB string comparison treats as equal to
            ' "", so the hidden-field menu id is used instead.
            If Request.QueryString.Item("MID") <> "" Then
                StrMID = Request.QueryString.Item("MID")
            Else
                StrMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, screen id, formatted date, two spaces and the
            ' time of day.
            dsmenubar = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), StrToolTxt, Session("evUsrId"), StrMID, Session("evJobRole"))
            dsmenubar.DataSetName = "menubars"
            If dsmenubar.Tables.Count > 0 Then
                dsmenubar.Tables(0).TableName = "menus"
                ' A first column named "Exit", or an empty second table, means there is no menu,
                ' so Xml2 is hidden and nothing is bound.
                If (dsmenubar.Tables(0).Columns(0).ColumnName = "Exit") Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsmenubar.Tables.Count > 1 Then
                If dsmenubar.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsmenubar.Tables(1).TableName = "items"
                ' With constraints enabled, duplicate values in the parent column or orphan child
                ' rows make the relation add fail with an exception.
                dr = New DataRelation("items", dsmenubar.Tables(0).Columns(0), dsmenubar.Tables(1).Columns(0), True)
                dsmenubar.Relations.Add(dr)
                dr.Nested = True
            End If
            tcount = dsmenubar.Tables.Count - 1
            For i = 1 To tcount
                ' Table 1 is renamed from "items" to "items1" here, and each level i is then
                ' linked from its column 1 to column 0 of level i+1. With three tables, the
                ' relations are menus.c0 to items1.c0 and items1.c1 to items2.c0.
                dsmenubar.Tables(i).TableName = "items" & i
                If i + 1 <= dsmenubar.Tables.Count - 1 Then
                    dr = New DataRelation("items" & i, dsmenubar.Tables(i).Columns(1), dsmenubar.Tables(i + 1).Columns(0), True)
                    dsmenubar.Relations.Add(dr)
                    dr.Nested = True
                End If
            Next
            xmlString = dsmenubar.GetXml()
            If dsmenubar.Tables.Count > 1 Then
                tcount = dsmenubar.Tables.Count - 1
                For i = 1 To tcount
                    ' Unique table names are needed for the relations, but every level must appear
                    ' as the same element, so tags such as "<items2>" become "<items>".
                    xmlString = Replace(xmlString, "<items" & i & ">", "<items>")
                    xmlString = Replace(xmlString, "</items" & i & ">", "</items>")
                Next
            End If
            ' If no tables came back, Xml2 keeps its previous document and visibility.
            If dsmenubar.Tables.Count > 0 Then
                resultDoc.LoadXml(xmlString)
                Xml2.Document = resultDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim strReportTbar As String
            ' Backslashes are doubled for the JavaScript string literal, so "a\b" becomes "a\\b".
            StrReportPath = StrReportPath.Replace("\", "\\")
            strReportTbar = "<script language='javascript'>" + "window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" + "</script>"
            RegisterStartupScript("OpenReport", strReportTbar)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label on the form from a default English caption, a control suffix and a resource
    ''' entry keyed by menu id plus that suffix, with menu "M1" giving "M1_BrID". FnAsgnCaptn
    ''' decides which of these the label finally shows.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim vCMenuId As String
            vCMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            'assign values to control captions

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Insurance Commission", "PGCaption", objTdll.FNReadResource(vCMenuId & "_PGCaption", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(vCMenuId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(vCMenuId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(vCMenuId & "_AcctID", strlang, "CAPTION"))
            LTTDBusnsDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnsDt", objTdll.FNReadResource(vCMenuId & "_BusnsDt", strlang, "CAPTION"))
            LTTNCommAmt.Text = FnAsgnCaptn(xmlDoc, "Commision Amount", "CommAmt", objTdll.FNReadResource(vCMenuId & "_CommAmt", strlang, "CAPTION"))
            LMULRemarks.Text = FnAsgnCaptn(xmlDoc, "Remarks", "Remarks", objTdll.FNReadResource(vCMenuId & "_Remarks", strlang, "CAPTION"))
            LLBLPolicyNo.Text = FnAsgnCaptn(xmlDoc, "Policy No.", "PolicyNo", objTdll.FNReadResource(vCMenuId & "_PolicyNo", strlang, "CAPTION"))
            LLBLPolicyDescr.Text = FnAsgnCaptn(xmlDoc, "Policy Name", "PolicyDescr", objTdll.FNReadResource(vCMenuId & "_PolicyDescr", strlang, "CAPTION"))
            LLBLSumAssured.Text = FnAsgnCaptn(xmlDoc, "Sum Assured", "SumAssured", objTdll.FNReadResource(vCMenuId & "_SumAssured", strlang, "CAPTION"))
            LLBLPremAmount.Text = FnAsgnCaptn(xmlDoc, "Premium Amount", "PremAmount", objTdll.FNReadResource(vCMenuId & "_PremAmount", strlang, "CAPTION"))
            LLBLPremFreq.Text = FnAsgnCaptn(xmlDoc, "Premium Frequency", "PremFreq", objTdll.FNReadResource(vCMenuId & "_PremFreq", strlang, "CAPTION"))
            LTTDLstPremDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Last Premium Date", "LstPremDt", objTdll.FNReadResource(vCMenuId & "_LstPremDt", strlang, "CAPTION"))
            LTTNLstPremAmt.Text = FnAsgnCaptn(xmlDoc, "Last Premium Amount", "LstPremAmt", objTdll.FNReadResource(vCMenuId & "_LstPremAmt", strlang, "CAPTION"))
            LTXTInsCmpID.Text = FnAsgnCaptn(xmlDoc, "Insurance Company", "InsCmpID", objTdll.FNReadResource(vCMenuId & "_InsCmpID", strlang, "CAPTION"))
            LTXTChqNo.Text = FnAsgnCaptn(xmlDoc, "Cheque No.", "ChqNo", objTdll.FNReadResource(vCMenuId & "_ChqNo", strlang, "CAPTION"))
            LTTDChqDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Cheque Date", "ChqDt", objTdll.FNReadResource(vCMenuId & "_ChqDt", strlang, "CAPTION"))
            LCHKDisbToBr.Text = FnAsgnCaptn(xmlDoc, "Distributed To Branch", "DisbToBr", objTdll.FNReadResource(vCMenuId & "_DisbToBr", strlang, "CAPTION"))
            LTTDDisbDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Distributed Date", "DisbDt", objTdll.FNReadResource(vCMenuId & "_DisbDt", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
End Class
