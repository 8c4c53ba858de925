Imports System.Xml

''' <summary>
''' The policy instance entry's business object: the policy in INS_tInstEnt, its nominees in
''' DEP_tAcctNominLnk and DEP_tApplntNomneeDetl, the addresses in SAM_tAddDetl.
''' </summary>
Public Class OM_INSInstanceEnt
    Inherits OM_Base

    Protected Overrides ReadOnly Property MainTable As String
        Get
            Return "INS_tInstEnt"
        End Get
    End Property

    ''' <summary>
    ''' Each description field is filled from its ID by a lookup. FnValidate later treats an empty
    ''' description as an unknown ID, so these fields must be refreshed before validation.
    ''' </summary>
    Protected Overrides Sub FnFillDescriptions()
        FnFillKeyDescriptions()
        FnSetFld("DCusBrID", FnBrName(FnFld("CusBrID")))
        FnSetFld("DCusID", FnLookup("SELECT CusName FROM CIF_tCusMst WHERE CusID=@p0", FnFld("CusID")))
        FnSetFld("DPolicyID", FnLookup("SELECT PolicyDescr FROM INS_tPolicyMst WHERE PolicyID=@p0", FnFld("PolicyID")))
        FnSetFld("DAgentID", FnLookup("SELECT AgentName FROM INS_tAgentMst WHERE AgentID=@p0", FnFld("AgentID")))
        FnSetFld("DDDCID", FnLookup("SELECT DDCName FROM INS_tDDCMst WHERE DDCID=@p0", FnFld("DDCID")))
        FnSetFld("DBrId_SAM_tBrMst", FnBrName(FnFld("BrId_SAM_tBrMst")))
        FnSetFld("DNominID", FnLookup("SELECT ApplnLName FROM DEP_tApplntNomneeDetl WHERE NominID=@p0", FnFld("NominID")))
        ' The expiry date is the start date plus the duration in years.
        Dim dtStart As Date
        ' And evaluates both sides, but TryParseExact cannot throw here. CInt rounds half to even,
        ' so a DurationYrs of 2.5 adds 2 years and 2.6 adds 3.
        If Date.TryParseExact(FnFld("InsStDt"), Global_asax.DateFormat, Nothing, Globalization.DateTimeStyles.None, dtStart) And Val(FnFld("DurationYrs")) > 0 Then
            FnSetFld("InsExpDt", Format(dtStart.AddYears(CInt(Val(FnFld("DurationYrs")))), Global_asax.DateFormat))
        Else
            ' An unparsable start date, or a duration that is zero, negative or not numeric,
            ' blanks the expiry instead of keeping a stale one.
            FnSetFld("InsExpDt", "")
        End If
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and the first failure's code is returned; an empty string
    ''' means the entry passes.
    ''' </summary>
    Protected Overrides Function FnValidate() As String
        Dim dtStart As Date
        If FnFld("CusID") <> "" And FnLookup("SELECT CusID FROM CIF_tCusMst WHERE CusID=@p0", FnFld("CusID")) = "" Then Return "INS015"
        If FnFld("PolicyID") = "" Or FnFld("PremFreq") = "" Or Val(FnFld("DurationYrs")) <= 0 Or
           Not Date.TryParseExact(FnFld("InsStDt"), Global_asax.DateFormat, Nothing, Globalization.DateTimeStyles.None, dtStart) Then Return "INS017"
        ' DPolicyID comes from FnFillDescriptions, so a policy ID with no INS_tPolicyMst row fails
        ' here even though it passed the required-field check.
        If FnFld("DPolicyID") = "" Then Return "INS018"
        ' Agent and DDC are optional, but when given their descriptions must resolve.
        If FnFld("AgentID") <> "" And FnFld("DAgentID") = "" Then Return "INS019"
        If FnFld("DDCID") <> "" And FnFld("DDDCID") = "" Then Return "INS020"
        Return ""
    End Function

    ''' <summary>
    ''' The account is expected to exist in DEP_tAcctMst; with no matching row, Rows(0) throws.
    ''' </summary>
    Protected Overrides Function FnNewEntry() As String
        Dim dtAcct As DataTable = ObjWELNONO.FnGetDataTable("SELECT AcctLName, CusBrID, CusID FROM DEP_tAcctMst WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2", FnFld("BrID"), FnFld("PrdID"), FnFld("AcctID"))
        FnSetFld("AcctLName", dtAcct.Rows(0)("AcctLName"))
        FnSetFld("CusBrID", dtAcct.Rows(0)("CusBrID"))
        FnSetFld("CusID", dtAcct.Rows(0)("CusID"))
        ' The customer's own address (RefType 'CUS') becomes the starting value of this policy's
        ' address.
        FnSetCusAddress(FnLookup("SELECT Address FROM SAM_tAddDetl WHERE RefType='CUS' AND RefID=@p0", dtAcct.Rows(0)("CusID")))
        FnSetFld("InsStDt", FnEnt("evBusnsDt"))
        FnSetEnt("evRecStatus", "")
        Return ""
    End Function

    ''' <summary>
    ''' ADDRESS is the field FnSaveDetails stores, and CusAdd carries the same text for display.
    ''' </summary>
    Private Sub FnSetCusAddress(ByVal StrAddress As String)
        FnSetFld("CusAdd", StrAddress)
        FnSetFld("ADDRESS", StrAddress)
    End Sub

    ''' <summary>
    ''' NomAdd matches the grid column that FnSaveDetails reads and FnLoadDetails returns.
    ''' </summary>
    Private Sub FnSetNomAddress(ByVal StrAddress As String)
        FnSetFld("NomAdd", StrAddress)
        FnSetFld("NomineeAdd", StrAddress)
    End Sub

#Region "Nominees"
    ''' <summary>
    ''' One INSCUS address is written with SlNo 0. Each grid row then gets SlNo 1, 2 and so on,
    ''' shared by its link row and its INSNOM address. FnLoadDetails pairs them on that number, so
    ''' both must use the same count.
    ''' </summary>
    Protected Overrides Sub FnSaveDetails(ByVal StrKind As String)
        Dim ArrKeys() As String = FnKeys()
        ObjWELNONO.FnExecuteNonQuery("INSERT INTO SAM_tAddDetl VALUES ('INSCUS', @p0, @p1, 0, @p2)", FnKeyString(), StrKind, FnFld("ADDRESS"))
        ' Without grid XML only the customer address is saved.
        If FnFld("NomineeDetails_GrdXml") = "" Then Return
        Dim XDoc As New XmlDocument
        XDoc.LoadXml(FnFld("NomineeDetails_GrdXml"))
        Dim IntSlNo As Integer = 0
        For Each XRow As XmlNode In XDoc.SelectNodes("/*/ROW")
            IntSlNo += 1
            Dim StrNominID As String = FnXmlVal(XRow, "NominID")
            ObjWELNONO.FnExecuteNonQuery("INSERT INTO DEP_tAcctNominLnk VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind, IntSlNo, StrNominID, FnXmlVal(XRow, "NominReln"), FnXmlVal(XRow, "BrId_SAM_tBrMst"))
            ' INSERT OR REPLACE overwrites a nominee already stored under the same key with the
            ' grid's title, initial, name and branch.
            ObjWELNONO.FnExecuteNonQuery("INSERT OR REPLACE INTO DEP_tApplntNomneeDetl VALUES (@p0, @p1, @p2, @p3, @p4)",
                StrNominID, FnXmlVal(XRow, "BrId_SAM_tBrMst"), FnXmlVal(XRow, "Title"), FnXmlVal(XRow, "Initial"), FnXmlVal(XRow, "ApplnLName"))
            ObjWELNONO.FnExecuteNonQuery("INSERT INTO SAM_tAddDetl VALUES ('INSNOM', @p0, @p1, @p2, @p3)", FnKeyString(), StrKind, IntSlNo, FnXmlVal(XRow, "NomAdd"))
        Next
    End Sub

    Protected Overrides Sub FnLoadDetails(ByVal StrKind As String)
        ' The address rows are keyed by FnKeyString and the record kind, not by the three key
        ' columns.
        FnSetCusAddress(FnLookup("SELECT Address FROM SAM_tAddDetl WHERE RefType='INSCUS' AND RefID=@p0 AND RecKind=@p1", FnKeyString(), StrKind))
        Dim ArrKeys() As String = FnKeys()
        ' Each link row is joined to its nominee and to the INSNOM address with the same RecKind
        ' and SlNo. The aliases give the column names the grid and FnSaveDetails use.
        Dim dtNom As DataTable = ObjWELNONO.FnGetDataTable("SELECT l.NominID, l.NominReln, n.Title, n.Initial, n.ApplnLName, l.NomBrID AS BrId_SAM_tBrMst, a.Address AS NomAdd " &
            "FROM DEP_tAcctNominLnk l LEFT JOIN DEP_tApplntNomneeDetl n ON n.NominID = l.NominID " &
            "LEFT JOIN SAM_tAddDetl a ON a.RefType='INSNOM' AND a.RefID=@p4 AND a.RecKind=l.RecKind AND a.SlNo=l.SlNo " &
            "WHERE l.BrID=@p0 AND l.PrdID=@p1 AND l.AcctID=@p2 AND l.RecKind=@p3 ORDER BY l.SlNo", ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind, FnKeyString())
        FnSetFld("NomineeDetails_GrdXml", FnGridXml(dtNom))
        FnSetFld("NomineeDetails_GridRecCnt", dtNom.Rows.Count)
        ' DelRows is emptied because the grid now matches the stored rows.
        FnSetFld("NomineeDetails_DelRows", "")
    End Sub

    ''' <summary>
    ''' FnMoveRows handles only the link table. The address rows are moved here because of their
    ''' different key, deleted when StrTo is empty and otherwise relabelled with the new kind.
    ''' </summary>
    Protected Overrides Sub FnMoveDetails(ByVal StrFrom As String, ByVal StrTo As String)
        FnMoveRows("DEP_tAcctNominLnk", StrFrom, StrTo)
        If StrTo = "" Then
            ObjWELNONO.FnExecuteNonQuery("DELETE FROM SAM_tAddDetl WHERE RefType IN ('INSCUS', 'INSNOM') AND RefID=@p0 AND RecKind=@p1", FnKeyString(), StrFrom)
        Else
            ObjWELNONO.FnExecuteNonQuery("UPDATE SAM_tAddDetl SET RecKind=@p2 WHERE RefType IN ('INSCUS', 'INSNOM') AND RefID=@p0 AND RecKind=@p1", FnKeyString(), StrFrom, StrTo)
        End If
    End Sub
#End Region

    ''' <summary>The entry's defaults: the business date, also as the policy's start date.</summary>
    Protected Overrides Sub FnSetDefaults()
        ' The base defaults run first; the start date takes the business date only when none was
        ' entered.
        MyBase.FnSetDefaults()
        If FnFld("InsStDt") = "" Then FnSetFld("InsStDt", FnEnt("evBusnsDt"))
    End Sub

    ''' <summary>The lists of the drop-downs ("premium", "Title") as a dataset's XML: text, value.</summary>
    Public Function FnRtnListItem(ByVal StrPurpose As String, ByVal StrXml As String) As String
        ' Rows come in SortOrd order, giving the drop-down's display order.
        Return ObjWELNONO.FnGetDataSet("SELECT ItemText, ItemValue FROM SAM_tListItem WHERE Purpose=@p0 ORDER BY SortOrd", StrPurpose).GetXml()
    End Function

    ''' <summary>
    ''' The lookups the page raises: the customer (name and address), the nominee (title, initial,
    ''' name, branch and address) and btnHidden, which refreshes the descriptions.
    ''' </summary>
    Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal StrCtlName As String, ByVal StrEventName As String, ByVal blnAllowOverride As Boolean) As String()
        FnParse(StrXml)
        ' Controls other than TXTCusID and TXTNominID only refresh the descriptions.
        Select Case StrCtlName
            Case "TXTCusID"
                Dim dtCus As DataTable = ObjWELNONO.FnGetDataTable("SELECT CusBrID, CusName FROM CIF_tCusMst WHERE CusID=@p0", FnFld("CusID"))
                ' An unknown customer fails before any field changes.
                If dtCus.Rows.Count = 0 Then Return FnFail("INS015")
                FnSetFld("CusBrID", dtCus.Rows(0)("CusBrID"))
                ' The address is re-read from the customer record, replacing any address typed for
                ' the policy.
                FnSetCusAddress(FnLookup("SELECT Address FROM SAM_tAddDetl WHERE RefType='CUS' AND RefID=@p0", FnFld("CusID")))
            Case "TXTNominID"
                Dim dtNom As DataTable = ObjWELNONO.FnGetDataTable("SELECT BrId, Title, Initial, ApplnLName FROM DEP_tApplntNomneeDetl WHERE NominID=@p0", FnFld("NominID"))
                If dtNom.Rows.Count = 0 Then Return FnFail("INS016")
                FnSetFld("BrId_SAM_tBrMst", dtNom.Rows(0)("BrId"))
                FnSetFld("Title", dtNom.Rows(0)("Title"))
                FnSetFld("Initial", dtNom.Rows(0)("Initial"))
                FnSetFld("ApplnLName", dtNom.Rows(0)("ApplnLName"))
                ' The nominee's address is read under RefType 'NOM', not the 'INSNOM' rows this
                ' entry saves.
                FnSetNomAddress(FnLookup("SELECT Address FROM SAM_tAddDetl WHERE RefType='NOM' AND RefID=@p0", FnFld("NominID")))
        End Select
        ' The descriptions are rebuilt after the lookup so they reflect the values just filled.
        FnFillDescriptions()
        Return FnReply("-1")
    End Function

End Class
