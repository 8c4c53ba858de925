Imports System.IO
Imports System.Xml
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage

''' <summary>
''' What the screens' business objects share: the request and reply messages and the maker-checker
''' cycle over a main table keyed by branch, product and account, whose versions are told apart by
''' RecKind: A authorised, U unauthorised, F draft, H the version the last authorised change replaced.
''' A screen's object names its table and adds its details, descriptions and rules.
''' </summary>
Public MustInherit Class OM_Base
    Public ScrXmlCaption As String
    ''' <summary>
    ''' Passed as the dataset schema each time a request is parsed; blank lets the tables be
    ''' inferred from DETAIL.
    ''' </summary>
    Public ScrXmlSchema As String
    Protected ObjWELNONO As New clsWELNONO
    Protected objXmlMsg As New clsXMLMessage
    Protected objTdll As New StrManip
    ''' <summary>
    ''' The entity values and dataset of the request being handled. FnParse fills both and the
    ''' helpers below read them, which is why each public entry point parses first.
    ''' </summary>
    Protected ColnEntVar() As Collection
    Protected dsFlds As DataSet

    ''' <summary>
    ''' The name is concatenated into the SQL below. The table needs the columns BrID, PrdID,
    ''' AcctID, RecKind, MakerId, MakeDt, ModifiedStatus, CheckerId and ChkDt.
    ''' </summary>
    Protected MustOverride ReadOnly Property MainTable As String
    ''' <summary>Fills the description (D…) and derived fields of the dataset.</summary>
    Protected MustOverride Sub FnFillDescriptions()
    ''' <summary>The message key of the first rule that the entry breaks, else "".</summary>
    Protected MustOverride Function FnValidate() As String
    ''' <summary>Fills the dataset for a new entry of a known account; "" or a message key.</summary>
    Protected MustOverride Function FnNewEntry() As String
    ''' <summary>
    ''' Called by FnSaveVersion after the main row is inserted; by then FnDeleteVersion has already
    ''' removed that kind's details.
    ''' </summary>
    Protected MustOverride Sub FnSaveDetails(ByVal StrKind As String)
    ''' <summary>
    ''' Called by FnLoadVersion once the main row's columns are in the dataset.
    ''' </summary>
    Protected MustOverride Sub FnLoadDetails(ByVal StrKind As String)
    ''' <summary>Moves the details of a version to another kind; StrTo "" deletes them.</summary>
    Protected MustOverride Sub FnMoveDetails(ByVal StrFrom As String, ByVal StrTo As String)

#Region "Message"
    Protected Sub FnParse(ByVal StrXml As String)
        ' Reset first, because FuncGetXMLString merges into an existing array and would otherwise
        ' keep the previous request's values.
        ColnEntVar = Nothing
        Dim StrErr As String = Nothing
        ' The request's error element is read and not used.
        objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrErr, ScrXmlSchema)
    End Sub

    ''' <summary>
    ''' Returns {code, reply message}. The reply carries the entity values and dataset as they stand
    ''' now, so changes made while handling go back to the page. A message key is turned into text
    ''' in the user's language (evUsrBrwLang) from the MSG resources.
    ''' </summary>
    Protected Function FnReply(ByVal StrCode As String, Optional ByVal StrMsgKey As String = "", Optional ByVal StrType As String = "PROCESS") As String()
        Dim StrErr As String = "<ERRMSG></ERRMSG>"
        If StrMsgKey <> "" Then StrErr = objXmlMsg.FnErrMsg(objTdll.FNReadResource(StrMsgKey, FnEnt("evUsrBrwLang"), "MSG"), StrType)
        Return New String() {StrCode, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErr)}
    End Function

    ''' <summary>
    ''' Failure uses code "1", against "-1" for success; rule breaks are reported as VALIDATIONS
    ''' unless another type is given.
    ''' </summary>
    Protected Function FnFail(ByVal StrMsgKey As String, Optional ByVal StrType As String = "VALIDATIONS") As String()
        Return FnReply("1", StrMsgKey, StrType)
    End Function

    Protected Function FnEnt(ByVal StrName As String) As String
        ' The first entry with that name wins; "" when the request carried none.
        For Each objCol As Collection In ColnEntVar
            If CStr(objCol("NAME")) = StrName Then Return CStr(objCol("INNERTEXT"))
        Next
        Return ""
    End Function

    Protected Sub FnSetEnt(ByVal StrName As String, ByVal StrValue As String)
        ' Only names the request carried are updated and a missing name is not added, so the page
        ' has to send, for example, evRecStatus for it to be set.
        For Each objCol As Collection In ColnEntVar
            If CStr(objCol("NAME")) = StrName Then
                objCol.Remove("INNERTEXT")
                objCol.Add(StrValue, "INNERTEXT")
            End If
        Next
    End Sub

    ''' <summary>Row 0 of a dataset table, made where the table has none.</summary>
    Protected Function FnRow(ByVal StrTable As String) As DataRow
        Dim dtTbl As DataTable = dsFlds.Tables(StrTable)
        ' An empty row is added so that reads and writes always have a row 0; rows after the first
        ' are not used here. The table must already exist in the dataset.
        If dtTbl.Rows.Count = 0 Then dtTbl.Rows.Add(dtTbl.NewRow())
        Return dtTbl.Rows(0)
    End Function

    ''' <summary>A field of the dataset by column name, whichever table holds it (DBNull where none does).</summary>
    Protected Function FnFldObj(ByVal StrCol As String) As Object
        ' Tables are searched in order and the first one holding the column answers; reading also
        ' adds row 0 to that table if it had none.
        For Each dtTbl As DataTable In dsFlds.Tables
            If dtTbl.Columns.Contains(StrCol) Then Return FnRow(dtTbl.TableName)(StrCol)
        Next
        Return DBNull.Value
    End Function

    ''' <summary>A field of the dataset as trimmed text ("" for DBNull).</summary>
    Protected Function FnFld(ByVal StrCol As String) As String
        Dim objVal As Object = FnFldObj(StrCol)
        Return If(IsDBNull(objVal), "", Trim(CStr(objVal)))
    End Function

    Protected Sub FnSetFld(ByVal StrCol As String, ByVal objValue As Object)
        ' Unlike the read, the value is written to every table that has the column; Nothing
        ' becomes DBNull.
        For Each dtTbl As DataTable In dsFlds.Tables
            If dtTbl.Columns.Contains(StrCol) Then FnRow(dtTbl.TableName)(StrCol) = If(objValue Is Nothing OrElse IsDBNull(objValue), DBNull.Value, objValue)
        Next
    End Sub

    ''' <summary>The first value of a lookup ("" when there is none).</summary>
    Protected Function FnLookup(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As String
        ' No row and NULL both give ""; numbers come back as their text.
        Return CStr(If(ObjWELNONO.FnExecuteScalar(StrSql, ArrParams), ""))
    End Function

    Protected Shared Function FnXmlVal(ByVal XRow As XmlNode, ByVal StrName As String) As String
        Dim XNode As XmlNode = XRow.SelectSingleNode(StrName)
        ' A missing child element reads as "".
        Return If(XNode Is Nothing, "", XNode.InnerText)
    End Function

    ''' <summary>A grid's rows as its XML (ROWS of ROW, a column an element), "" for none.</summary>
    Protected Shared Function FnGridXml(ByVal dtRows As DataTable) As String
        ' No rows gives "" rather than an empty ROWS element, and Grid counts that as 0. Two rows
        ' with columns NominID and Name give
        ' <ROWS><ROW><NominID>..</NominID><Name>..</Name></ROW>...</ROWS>; DBNull becomes empty
        ' text.
        If dtRows.Rows.Count = 0 Then Return ""
        Dim XDoc As New XmlDocument
        XDoc.AppendChild(XDoc.CreateElement("ROWS"))
        For Each drRow As DataRow In dtRows.Rows
            Dim XRow As XmlNode = XDoc.DocumentElement.AppendChild(XDoc.CreateElement("ROW"))
            For Each dcCol As DataColumn In dtRows.Columns
                XRow.AppendChild(XDoc.CreateElement(dcCol.ColumnName)).InnerText = If(IsDBNull(drRow(dcCol)), "", CStr(drRow(dcCol)))
            Next
        Next
        Return XDoc.OuterXml
    End Function

    Protected Function FnBrName(ByVal StrBrId As String) As String
        Return FnLookup("SELECT BrName FROM SAM_tBrMst WHERE BrId=@p0", StrBrId)
    End Function

    ''' <summary>The descriptions of the keys: branch, product and account.</summary>
    Protected Sub FnFillKeyDescriptions()
        ' The descriptions go into the D-prefixed fields and come out as "" for unknown keys.
        FnSetFld("DBrID", FnBrName(FnFld("BrID")))
        FnSetFld("DPrdID", FnLookup("SELECT PrdName FROM DEP_tPrdMst WHERE PrdID=@p0", FnFld("PrdID")))
        FnSetFld("DAcctID", FnLookup("SELECT AcctLName FROM DEP_tAcctMst WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2", FnFld("BrID"), FnFld("PrdID"), FnFld("AcctID")))
    End Sub
#End Region

#Region "Record versions"
    Protected Function FnKeys() As String()
        ' The order branch, product, account matches @p0, @p1 and @p2 in the queries of this
        ' region that use it.
        Return New String() {FnFld("BrID"), FnFld("PrdID"), FnFld("AcctID")}
    End Function

    Protected Function FnKeyString() As String
        ' For example, keys 01, SB and 1001 give 01|SB|1001.
        Return Join(FnKeys(), "|")
    End Function

    Protected Function FnExists(ByVal StrKind As String) As Boolean
        Dim ArrKeys() As String = FnKeys()
        ' Counts the rows of one RecKind for the current keys.
        Return ObjWELNONO.FnExecuteScalar("SELECT COUNT(*) FROM " & MainTable & " WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind) > 0
    End Function

    Protected Function FnMaker(ByVal StrKind As String) As String
        Dim ArrKeys() As String = FnKeys()
        ' The maker of that version, or "" when there is none.
        Return FnLookup("SELECT MakerId FROM " & MainTable & " WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind)
    End Function

    Private Function FnDbColumns() As List(Of String)
        Dim lstCols As New List(Of String)
        For Each drCol As DataRow In ObjWELNONO.FnGetDataTable("PRAGMA table_info(" & MainTable & ")").Rows
            lstCols.Add(CStr(drCol("name")))
        Next
        Return lstCols
    End Function

    ''' <summary>Saves the dataset as the version StrKind, replacing one that is there.</summary>
    Protected Sub FnSaveVersion(ByVal StrKind As String)
        ' Removing the kind first keeps at most one row of each kind per key. It also clears that
        ' kind's details before FnSaveDetails writes them again.
        FnDeleteVersion(StrKind)
        Dim lstCols As List(Of String) = FnDbColumns()
        Dim lstValues As New List(Of Object)
        For Each StrCol As String In lstCols
            Select Case StrCol
                Case "RecKind" : lstValues.Add(StrKind)
                Case "MakerId" : lstValues.Add(FnEnt("evUsrId"))
                Case "MakeDt" : lstValues.Add(FnEnt("evDateTime"))
                ' Y marks an unauthorised change to a record that is already authorised: a first
                ' confirm gives N, a later modify-and-confirm gives Y. Drafts always get N.
                Case "ModifiedStatus" : lstValues.Add(If(StrKind = "U" And FnExists("A"), "Y", "N"))
                Case "CheckerId", "ChkDt" : lstValues.Add(DBNull.Value)
                ' Every other column takes the dataset field of the same name, or DBNull where no
                ' table holds it.
                Case Else : lstValues.Add(FnFldObj(StrCol))
            End Select
        Next
        Dim lstParams As New List(Of String)
        For IntLoop As Integer = 0 To lstCols.Count - 1
            lstParams.Add("@p" & IntLoop)
        Next
        ' The n-th column pairs with @pn and with the n-th value, so the three lists must stay in
        ' step.
        ObjWELNONO.FnExecuteNonQuery("INSERT INTO " & MainTable & " (" & Join(lstCols.ToArray(), ", ") & ") VALUES (" & Join(lstParams.ToArray(), ", ") & ")", lstValues.ToArray())
        FnSaveDetails(StrKind)
    End Sub

    ''' <summary>Loads the version StrKind into the dataset and the entity values; False when there is none.</summary>
    Protected Function FnLoadVersion(ByVal StrKind As String) As Boolean
        Dim ArrKeys() As String = FnKeys()
        Dim dtRec As DataTable = ObjWELNONO.FnGetDataTable("SELECT * FROM " & MainTable & " WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind)
        If dtRec.Rows.Count = 0 Then Return False
        For Each dcCol As DataColumn In dtRec.Columns
            ' FnSetFld passes over columns the dataset lacks.
            FnSetFld(dcCol.ColumnName, dtRec.Rows(0)(dcCol))
        Next
        FnLoadDetails(StrKind)
        Dim drRec As DataRow = dtRec.Rows(0)
        ' InStr gives the kind's position in AUFH, and that position picks the status: F is 3, so
        ' Draft.
        FnSetEnt("evRecStatus", Choose(InStr("AUFH", StrKind), "Authorised", "Unauthorised", "Draft", "History"))
        ' These entity values change only if the request carried their names.
        FnSetEnt("evRecModifiedStatus", If(IsDBNull(drRec("ModifiedStatus")), "", drRec("ModifiedStatus")))
        FnSetEnt("evModifiedBy", If(IsDBNull(drRec("MakerId")), "", drRec("MakerId")))
        FnSetEnt("evModifiedDate", If(IsDBNull(drRec("MakeDt")), "", drRec("MakeDt")))
        Return True
    End Function

    ''' <summary>Moves the record's rows of a table keyed by branch, product, account and RecKind to another kind; StrTo "" deletes them.</summary>
    Protected Sub FnMoveRows(ByVal StrTable As String, ByVal StrFrom As String, ByVal StrTo As String)
        Dim ArrKeys() As String = FnKeys()
        ' An empty target deletes the rows instead of relabelling them.
        If StrTo = "" Then
            ObjWELNONO.FnExecuteNonQuery("DELETE FROM " & StrTable & " WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrFrom)
        Else
            ObjWELNONO.FnExecuteNonQuery("UPDATE " & StrTable & " SET RecKind=@p4 WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrFrom, StrTo)
        End If
    End Sub

    Protected Sub FnDeleteVersion(ByVal StrKind As String)
        ' The main row and its details go together.
        FnMoveRows(MainTable, StrKind, "")
        FnMoveDetails(StrKind, "")
    End Sub

    Protected Sub FnMoveVersion(ByVal StrFrom As String, ByVal StrTo As String)
        ' The target is emptied first so that one row per kind remains. Moving A to H therefore
        ' drops the earlier history, leaving only the last replaced version.
        FnDeleteVersion(StrTo)
        FnMoveRows(MainTable, StrFrom, StrTo)
        FnMoveDetails(StrFrom, StrTo)
    End Sub
#End Region

#Region "Toolbar"
    ''' <summary>The keys must be entered and the account known; "" or a message key.</summary>
    Protected Function FnCheckKeys() As String
        Dim ArrKeys() As String = FnKeys()
        ' INS001 for a blank key, INS002 when the account is not in DEP_tAcctMst.
        If ArrKeys(0) = "" Or ArrKeys(1) = "" Or ArrKeys(2) = "" Then Return "INS001"
        If FnLookup("SELECT AcctID FROM DEP_tAcctMst WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2", ArrKeys(0), ArrKeys(1), ArrKeys(2)) = "" Then Return "INS002"
        Return ""
    End Function

    ''' <summary>N, M, V, D, G, U and H: the record (or its draft, unauthorised or earlier version) is read.</summary>
    Public Function FnFetchFrmDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
        FnParse(StrXml)
        Dim StrKeyMsg As String = FnCheckKeys()
        If StrKeyMsg <> "" Then Return FnFail(StrKeyMsg)
        Dim StrMsg As String = ""
        ' The last letter of the operation tag picks the case. Letters without their own case load
        ' the unauthorised version and fall back to the authorised one through AndAlso, so a
        ' pending change is shown in preference.
        Select Case Right(FnEnt("evOprtnTag"), 1)
            Case "N"
                ' A new entry is refused while an authorised or unauthorised version exists.
                If FnExists("A") Or FnExists("U") Then Return FnFail("INS003")
                StrMsg = FnNewEntry()
            Case "G"
                If Not FnLoadVersion("F") Then StrMsg = "INS005"
            Case "U"
                If Not FnLoadVersion("U") Then StrMsg = "INS006"
            Case "H"
                If Not FnLoadVersion("H") Then StrMsg = "INS007"
            Case Else
                If Not FnLoadVersion("U") AndAlso Not FnLoadVersion("A") Then StrMsg = "INS004"
        End Select
        If StrMsg <> "" Then Return FnFail(StrMsg)
        ' Descriptions are filled only once a version or a new entry is in the dataset.
        FnFillDescriptions()
        Return FnReply("-1")
    End Function

    ''' <summary>Draft (…F), confirm (…C), authorise (A), reject (R), print (P) and execute (E).</summary>
    Public Function FnSetToDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
        FnParse(StrXml)
        Dim StrTag As String = FnEnt("evOprtnTag")
        Dim StrKeyMsg As String = FnCheckKeys()
        ' Only the E operation may go ahead without valid keys.
        If StrKeyMsg <> "" And StrTag <> "E" Then Return FnFail(StrKeyMsg)
        FnFillDescriptions()
        ' The last letter picks the operation. For confirm, the first letter says whether it is
        ' new or a modification: NC confirms a new record, MC a change.
        Select Case Right(StrTag, 1)
            Case "F"
                ' A draft is saved without FnValidate.
                FnSaveVersion("F")
                Return FnReply("-1", "INS009")
            Case "C"
                Dim blnExists As Boolean = FnExists("A") Or FnExists("U")
                If Left(StrTag, 1) = "N" And blnExists Then Return FnFail("INS003")
                If Left(StrTag, 1) = "M" And Not blnExists Then Return FnFail("INS004")
                Dim StrRule As String = FnValidate()
                If StrRule <> "" Then Return FnFail(StrRule)
                ' The confirmed entry replaces any unauthorised version, and the draft it came
                ' from is removed.
                FnSaveVersion("U")
                FnDeleteVersion("F")
                FnSetEnt("evRecStatus", "Unauthorised")
                Return FnReply("-1", "INS008")
            Case "A"
                If Not FnExists("U") Then Return FnFail("INS006")
                ' The maker cannot authorise their own change unless blnAllowOverride is set; the
                ' refusal is reported as BREXCEPTIONS.
                If FnMaker("U") = FnEnt("evUsrId") And Not blnAllowOverride Then Return FnFail("INS013", "BREXCEPTIONS")
                ' The authorised version goes to history first. Moving U to A empties the A slot,
                ' so without this step the old authorised version would be lost.
                If FnExists("A") Then FnMoveVersion("A", "H")
                FnMoveVersion("U", "A")
                Dim ArrKeys() As String = FnKeys()
                ' The checker is stamped after the move, on the row that is now authorised.
                ObjWELNONO.FnExecuteNonQuery("UPDATE " & MainTable & " SET CheckerId=@p3, ChkDt=@p4 WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind='A'", ArrKeys(0), ArrKeys(1), ArrKeys(2), FnEnt("evUsrId"), FnEnt("evDateTime"))
                FnSetEnt("evRecStatus", "Authorised")
                Return FnReply("-1", "INS010")
            Case "R"
                If Not FnExists("U") Then Return FnFail("INS006")
                FnDeleteVersion("U")
                Return FnReply("-1", "INS011")
            Case "P"
                ' The report's address goes back to the page in the URL column of TBLCONTROLDEF.
                FnRow("TBLCONTROLDEF")("URL") = FnWriteReport()
                Return FnReply("-1")
        End Select
        ' Other letters, E among them, change nothing here and report success.
        Return FnReply("-1")
    End Function

    ''' <summary>D: the record goes with its versions.</summary>
    Public Function FnDeleteFrmDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
        FnParse(StrXml)
        Dim StrKeyMsg As String = FnCheckKeys()
        If StrKeyMsg <> "" Then Return FnFail(StrKeyMsg)
        ' Drafts or history alone do not count as a record.
        If Not FnExists("A") And Not FnExists("U") Then Return FnFail("INS004")
        ' All four kinds are deleted, details included.
        For Each StrKind As String In {"A", "U", "F", "H"}
            FnDeleteVersion(StrKind)
        Next
        Return FnReply("-1", "INS012")
    End Function

    ''' <summary>The entry's defaults: the business date.</summary>
    Public Function FnInitPage(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
        ' There is no key check here: this only sets defaults on the parsed dataset.
        FnParse(StrXml)
        FnSetDefaults()
        Return FnReply("-1")
    End Function

    ''' <summary>Sets the entry's defaults in the dataset: the business date.</summary>
    Protected Overridable Sub FnSetDefaults()
        ' Overridable so a screen can add its own defaults alongside the business date.
        FnSetFld("HdnBusnsDt", FnEnt("evBusnsDt"))
    End Sub

    ''' <summary>
    ''' Writes the record (its fields and grid rows) as an HTML page under Reports/ and returns its address.
    ''' </summary>
    Protected Function FnWriteReport() As String
        Dim StrDir As String = Path.Combine(HttpRuntime.AppDomainAppPath, "Reports")
        Directory.CreateDirectory(StrDir)
        ' The name is built from the table, the keys and a time stamp to the millisecond; keys 01,
        ' SB and 1001 give MainTable_01_SB_1001_ followed by the stamp.
        Dim StrName As String = MainTable & "_" & Join(FnKeys(), "_") & "_" & Format(Now, "yyyyMMddHHmmssfff") & ".htm"
        Dim objHtml As New Text.StringBuilder("<html><head><title>" & MainTable & "</title></head><body><h3>" & HttpUtility.HtmlEncode(FnEnt("evCmpName")) & "</h3><table border='1'>")
        For Each dtTbl As DataTable In dsFlds.Tables
            ' These two tables are not written to the report.
            If dtTbl.TableName = "TBLOMTASK" Or dtTbl.TableName = "TBLCONTROLDEF" Then Continue For
            For Each dcCol As DataColumn In dtTbl.Columns
                ' Each column is read by name through FnFld, so blank values are left out.
                Dim StrVal As String = FnFld(dcCol.ColumnName)
                If StrVal = "" Then Continue For
                ' Grid columns ending in _GrdXml are shown as name: value; pairs, one line per
                ' ROW, leaving out cells whose text starts with <.
                If dcCol.ColumnName.EndsWith("_GrdXml") Then
                    Dim XDoc As New XmlDocument
                    XDoc.LoadXml(StrVal)
                    StrVal = ""
                    For Each XRow As XmlNode In XDoc.SelectNodes("/*/ROW")
                        For Each XCol As XmlNode In XRow.ChildNodes
                            If Not XCol.InnerText.StartsWith("<") Then StrVal &= XCol.Name & ": " & XCol.InnerText & "; "
                        Next
                        StrVal &= vbLf
                    Next
                ElseIf StrVal.StartsWith("<") Then
                    ' Any other value that holds XML is left out.
                    Continue For
                End If
                ' Encoder.Decode restores the line breaks before the text is HTML-encoded; each
                ' line feed then becomes <br/>.
                objHtml.Append("<tr><td>" & dcCol.ColumnName & "</td><td>" & Replace(HttpUtility.HtmlEncode(New Encoder().Decode(StrVal)), vbLf, "<br/>") & "</td></tr>")
            Next
        Next
        File.WriteAllText(Path.Combine(StrDir, StrName), objHtml.Append("</table></body></html>").ToString())
        ' The path is relative to the site root, matching the Reports folder under the application
        ' path.
        Return "/Reports/" & StrName
    End Function
#End Region

End Class
