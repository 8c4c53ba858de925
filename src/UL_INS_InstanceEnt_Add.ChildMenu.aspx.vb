' Builds the page's child menu, opens a report in a popup window and sets the page's label
' captions. ProcChildMenu asks ObjOmMgr for the menu tables, links them with nested relations and
' turns them into XML with a uniform `items` element at every level, then binds that XML to the
' Xml2 control or hides the control. ProcGenerateRpt puts a startup script on the page that opens
' a report path. ProcAsgnValToCaptn gives each label its text from FnAsgnCaptn. Menu and caption
' code both read values from HdnPageQryStrVal.
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' StrToolTxt is passed unchanged to FnGetChildMnuDetl. Xml2 is hidden when the result says
    ''' "Exit" or has an empty second table.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim DrRelation As DataRelation
            Dim DsMenu As New DataSet
            Dim IntCount, IntLoop As Integer
            Dim StrMenuId, StrXml As String
            Dim XmlMenuDoc As New XmlDocument

            ' The MID query string value wins. Without it, the menu id is the first value that
            ' FnRetPageHdnVal reads from the hidden field.
            If Request.QueryString("MID") <> "" Then
                StrMenuId = Request.QueryString("MID")
            Else
                StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the session user id, hidden value 2, today's date in
            ' Global_asax.DateFormat, two spaces and the time of day.
            DsMenu = ObjOmMgr.FnGetChildMnuDetl(CStr(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString()), StrToolTxt, CStr(Session("evUsrId")), StrMenuId, CStr(Session("evJobRole")))
            ' GetXml uses the DataSet name as the root element, so the output starts with
            ' `<menubars>`.
            DsMenu.DataSetName = "menubars"

            If DsMenu.Tables.Count > 0 Then
                DsMenu.Tables(0).TableName = "menus"
                ' A first column named "Exit" hides the menu and stops before any XML is built.
                If DsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If DsMenu.Tables.Count > 1 Then
                If DsMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                DsMenu.Tables(1).TableName = "items"
                ' Table 0 column 0 is the parent key and table 1 column 0 the child key. Passing
                ' True creates constraints, so every child value must exist among the parent
                ' values. Nested makes GetXml write each item inside its menu element.
                DrRelation = New DataRelation("items", DsMenu.Tables(0).Columns(0), DsMenu.Tables(1).Columns(0), True)
                DsMenu.Relations.Add(DrRelation)
                DrRelation.Nested = True
            End If

            ' Every table from index 1 is renamed items1, items2 and so on, which replaces the
            ' name set above. Table names must be unique within the DataSet, so the tables cannot
            ' all be called "items" here.
            IntCount = DsMenu.Tables.Count - 1
            For IntLoop = 1 To IntCount
                DsMenu.Tables(IntLoop).TableName = "items" & IntLoop
                ' Each table is chained to the next one, from column 1 to column 0. With 3 tables,
                ' items1 links to items2; at IntLoop = 2 the check 3 <= 2 fails, so the last table
                ' gets no child.
                If IntLoop + 1 <= DsMenu.Tables.Count - 1 Then
                    DrRelation = New DataRelation("items" & IntLoop, DsMenu.Tables(IntLoop).Columns(1), DsMenu.Tables(IntLoop + 1).Columns(0), True)
                    DsMenu.Relations.Add(DrRelation)
                    DrRelation.Nested = True
                End If
            Next

            StrXml = DsMenu.GetXml()
            ' The numbered element names are folded back to `<items>`/`</items>`, so every nesting
            ' level uses the same tag. The closing `>` in the search text keeps `<items1>` from
            ' matching inside `<items10>`.
            If DsMenu.Tables.Count > 1 Then
                IntCount = DsMenu.Tables.Count - 1
                For IntLoop = 1 To IntCount
                    StrXml = Replace(StrXml, "<items" & IntLoop & ">", "<items>")
                    StrXml = Replace(StrXml, "</items" & IntLoop & ">", "</items>")
                Next
            End If

            ' With no tables, nothing is loaded and Xml2 keeps its current visibility.
            If DsMenu.Tables.Count > 0 Then
                XmlMenuDoc.LoadXml(StrXml)
                Xml2.Document = XmlMenuDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The path is embedded in a single-quoted JavaScript string, where a single backslash would
    ''' start an escape. Doubling keeps it literal, so `a\b` is written as `a\\b` and the browser
    ''' sees `a\b`.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            ' The fixed key "OpenReport" means a second registration with that key in the same
            ' request is ignored, so at most one report window opens per postback.
            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each label gets FnAsgnCaptn with an English default text, a caption key and the resource
    ''' caption for StrPgFlvId &amp; "_" &amp; key in strlang. The key usually matches the label
    ''' name's suffix, with exceptions: LTTDInsStDt_TEXT uses "InsStDt" and the LTXTGN_ labels drop
    ''' "GN_". A new label must use the same key in both arguments.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            ' This is the same hidden value 1 that ProcChildMenu uses as its fallback menu id.
            ' Here it is the prefix of every resource key.
            Dim StrPgFlvId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Insurance Instance Entity", "PGCaption", objTdll.FNReadResource(StrPgFlvId & "_PGCaption", strlang, "CAPTION"))
            LMULAccountDet.Text = FnAsgnCaptn(xmlDoc, "Asset Details", "AccountDet", objTdll.FNReadResource(StrPgFlvId & "_AccountDet", strlang, "CAPTION"))
            LTXTAreaCd.Text = FnAsgnCaptn(xmlDoc, "Area Code", "AreaCd", objTdll.FNReadResource(StrPgFlvId & "_AreaCd", strlang, "CAPTION"))
            LCHKRepAgent.Text = FnAsgnCaptn(xmlDoc, "IsZalveno Agent", "RepAgent", objTdll.FNReadResource(StrPgFlvId & "_RepAgent", strlang, "CAPTION"))
            LADDNomineeAdd.Text = FnAsgnCaptn(xmlDoc, "Nominee Address", "NomineeAdd", objTdll.FNReadResource(StrPgFlvId & "_NomineeAdd", strlang, "CAPTION"))
            LTXTLoantype.Text = FnAsgnCaptn(xmlDoc, "Loan Type", "Loantype", objTdll.FNReadResource(StrPgFlvId & "_Loantype", strlang, "CAPTION"))
            LTXTLoanAcctNo.Text = FnAsgnCaptn(xmlDoc, "Loan Account No", "LoanAcctNo", objTdll.FNReadResource(StrPgFlvId & "_LoanAcctNo", strlang, "CAPTION"))
            LTXTInitial.Text = FnAsgnCaptn(xmlDoc, "Initial", "Initial", objTdll.FNReadResource(StrPgFlvId & "_Initial", strlang, "CAPTION"))
            LTXTAgentID.Text = FnAsgnCaptn(xmlDoc, "Agent ID", "AgentID", objTdll.FNReadResource(StrPgFlvId & "_AgentID", strlang, "CAPTION"))
            LTXTDDCID.Text = FnAsgnCaptn(xmlDoc, "DDC ID", "DDCID", objTdll.FNReadResource(StrPgFlvId & "_DDCID", strlang, "CAPTION"))
            LCHKIfExist.Text = FnAsgnCaptn(xmlDoc, "If Nominee Exist", "IfExist", objTdll.FNReadResource(StrPgFlvId & "_IfExist", strlang, "CAPTION"))
            LTXTNominID.Text = FnAsgnCaptn(xmlDoc, "Nominee ID", "NominID", objTdll.FNReadResource(StrPgFlvId & "_NominID", strlang, "CAPTION"))
            LCBOTitle.Text = FnAsgnCaptn(xmlDoc, "Title", "Title", objTdll.FNReadResource(StrPgFlvId & "_Title", strlang, "CAPTION"))
            LLBLAcctLName.Text = FnAsgnCaptn(xmlDoc, "Account Name", "AcctLName", objTdll.FNReadResource(StrPgFlvId & "_AcctLName", strlang, "CAPTION"))
            LTXTPolicyNo.Text = FnAsgnCaptn(xmlDoc, "Policy No", "PolicyNo", objTdll.FNReadResource(StrPgFlvId & "_PolicyNo", strlang, "CAPTION"))
            LADDADDRESS.Text = FnAsgnCaptn(xmlDoc, "Address", "ADDRESS", objTdll.FNReadResource(StrPgFlvId & "_ADDRESS", strlang, "CAPTION"))
            LTXTCusBrID.Text = FnAsgnCaptn(xmlDoc, "Customer BrID", "CusBrID", objTdll.FNReadResource(StrPgFlvId & "_CusBrID", strlang, "CAPTION"))
            LTXTBrId_SAM_tBrMst.Text = FnAsgnCaptn(xmlDoc, "Nominee Branch ID", "BrId_SAM_tBrMst", objTdll.FNReadResource(StrPgFlvId & "_BrId_SAM_tBrMst", strlang, "CAPTION"))
            LTXTApplnLName.Text = FnAsgnCaptn(xmlDoc, "Nominee Name", "ApplnLName", objTdll.FNReadResource(StrPgFlvId & "_ApplnLName", strlang, "CAPTION"))
            LTXTNominReln.Text = FnAsgnCaptn(xmlDoc, "Nominee Relationship", "NominReln", objTdll.FNReadResource(StrPgFlvId & "_NominReln", strlang, "CAPTION"))
            LTTNPremAmount.Text = FnAsgnCaptn(xmlDoc, "Premium Amount", "PremAmount", objTdll.FNReadResource(StrPgFlvId & "_PremAmount", strlang, "CAPTION"))
            LTTDInsStDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Insurance Start Date", "InsStDt", objTdll.FNReadResource(StrPgFlvId & "_InsStDt", strlang, "CAPTION"))
            LLBLInsExpDt.Text = FnAsgnCaptn(xmlDoc, "Insurance Expiry Date", "InsExpDt", objTdll.FNReadResource(StrPgFlvId & "_InsExpDt", strlang, "CAPTION"))
            LTTNSumAssured.Text = FnAsgnCaptn(xmlDoc, "Sum Assured", "SumAssured", objTdll.FNReadResource(StrPgFlvId & "_SumAssured", strlang, "CAPTION"))
            LTTNDurationYrs.Text = FnAsgnCaptn(xmlDoc, "Duration in Years", "DurationYrs", objTdll.FNReadResource(StrPgFlvId & "_DurationYrs", strlang, "CAPTION"))
            LCBOPremFreq.Text = FnAsgnCaptn(xmlDoc, "Premium Frequency", "PremFreq", objTdll.FNReadResource(StrPgFlvId & "_PremFreq", strlang, "CAPTION"))
            LTXTCusID.Text = FnAsgnCaptn(xmlDoc, "Customer/Folio NO", "CusID", objTdll.FNReadResource(StrPgFlvId & "_CusID", strlang, "CAPTION"))
            LTXTPolicyID.Text = FnAsgnCaptn(xmlDoc, "Policy", "PolicyID", objTdll.FNReadResource(StrPgFlvId & "_PolicyID", strlang, "CAPTION"))
            LTXTPolicyTypeID.Text = FnAsgnCaptn(xmlDoc, "Policy Type ", "PolicyTypeID", objTdll.FNReadResource(StrPgFlvId & "_PolicyTypeID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrPgFlvId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrPgFlvId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrPgFlvId & "_AcctID", strlang, "CAPTION"))
            LTXTGN_AccountDetails.Text = FnAsgnCaptn(xmlDoc, "AccountDetails", "AccountDetails", objTdll.FNReadResource(StrPgFlvId & "_AccountDetails", strlang, "CAPTION"))
            LTXTGN_PolicyDetails.Text = FnAsgnCaptn(xmlDoc, "PolicyDetails", "PolicyDetails", objTdll.FNReadResource(StrPgFlvId & "_PolicyDetails", strlang, "CAPTION"))
            LTXTGN_LoanDetails.Text = FnAsgnCaptn(xmlDoc, "LoanDetails", "LoanDetails", objTdll.FNReadResource(StrPgFlvId & "_LoanDetails", strlang, "CAPTION"))
            LTXTGN_NomineeDetails.Text = FnAsgnCaptn(xmlDoc, "NomineeDetails", "NomineeDetails", objTdll.FNReadResource(StrPgFlvId & "_NomineeDetails", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
End Class
