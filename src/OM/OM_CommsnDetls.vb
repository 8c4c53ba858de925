Imports System.Xml

Namespace OM_Insurance
    ''' <summary>
    ''' The insurance commission's business object: the commission of a policy account in
    ''' INS_tCommsnDetls and its rows (each payment's amount and cheque) in INS_tCommsnRows. The
    ''' policy's details are read from the account's instance entry (INS_tInstEnt).
    ''' </summary>
    Public Class OM_CommsnDetls
        Inherits OM_Base

        Protected Overrides ReadOnly Property MainTable As String
            Get
                Return "INS_tCommsnDetls"
            End Get
        End Property

        ''' <summary>The account's instance entry, the authorised version before the unauthorised one; Nothing when there is none.</summary>
        Private Function FnPolicy() As DataRow
            Dim ArrKeys() As String = FnKeys()
            Dim dtPolicy As DataTable = ObjWELNONO.FnGetDataTable("SELECT e.PolicyNo, p.PolicyDescr, e.SumAssured, e.PremAmount, l.ItemText AS PremFreq FROM INS_tInstEnt e " &
                "LEFT JOIN INS_tPolicyMst p ON p.PolicyID = e.PolicyID LEFT JOIN SAM_tListItem l ON l.Purpose = 'premium' AND l.ItemValue = e.PremFreq " &
                "WHERE e.BrID=@p0 AND e.PrdID=@p1 AND e.AcctID=@p2 AND e.RecKind IN ('A', 'U') ORDER BY e.RecKind", ArrKeys(0), ArrKeys(1), ArrKeys(2))
            Return If(dtPolicy.Rows.Count = 0, Nothing, dtPolicy.Rows(0))
        End Function

        Private Function FnGridRows() As XmlNodeList
            Dim XDoc As New XmlDocument
            If FnFld("GrdCommsn_GrdXml") <> "" Then XDoc.LoadXml(FnFld("GrdCommsn_GrdXml"))
            Return XDoc.SelectNodes("/*/ROW")
        End Function

        ''' <summary>The key and company descriptions, the policy's details, and the commission as the total of its rows where it has any.</summary>
        Protected Overrides Sub FnFillDescriptions()
            FnFillKeyDescriptions()
            Dim drPolicy As DataRow = FnPolicy()
            For Each StrCol As String In {"PolicyNo", "PolicyDescr", "SumAssured", "PremAmount", "PremFreq"}
                FnSetFld(StrCol, If(drPolicy Is Nothing, "", drPolicy(StrCol)))
            Next
            FnSetFld("DInsCmpID", FnLookup("SELECT InsCmpName FROM INS_tInsCmpMst WHERE InsCmpID=@p0", FnFld("InsCmpID")))
            Dim XRows As XmlNodeList = FnGridRows()
            If XRows.Count > 0 Then FnSetFld("CommAmt", XRows.Cast(Of XmlNode).Sum(Function(XRow) Val(FnXmlVal(XRow, "CommAmt"))))
        End Sub

        Protected Overrides Function FnValidate() As String
            If FnPolicy() Is Nothing Then Return "INS021"
            If FnFld("InsCmpID") = "" Or Val(FnFld("CommAmt")) <= 0 Then Return "INS023"
            If FnFld("DInsCmpID") = "" Then Return "INS022"
            Return ""
        End Function

        Protected Overrides Function FnNewEntry() As String
            If FnPolicy() Is Nothing Then Return "INS021"
            FnSetDefaults()
            FnSetEnt("evRecStatus", "")
            Return ""
        End Function

        ''' <summary>The entry's defaults: the business date (also of the operation) and the operator's branch.</summary>
        Protected Overrides Sub FnSetDefaults()
            If FnFld("BusnsDt") = "" Then FnSetFld("BusnsDt", FnEnt("evBusnsDt"))
            FnSetFld("BusnsDate", FnEnt("evBusnsDt"))
            FnSetFld("NewOprBDate", FnEnt("evBusnsDt"))
            FnSetFld("OprBrID", FnEnt("evBrId"))
        End Sub

#Region "Commission rows"
        Protected Overrides Sub FnSaveDetails(ByVal StrKind As String)
            Dim ArrKeys() As String = FnKeys()
            Dim IntSlNo As Integer = 0
            For Each XRow As XmlNode In FnGridRows()
                IntSlNo += 1
                ObjWELNONO.FnExecuteNonQuery("INSERT INTO INS_tCommsnRows VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                    ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind, IntSlNo, Val(FnXmlVal(XRow, "CommAmt")), FnXmlVal(XRow, "ChqNo"), FnXmlVal(XRow, "ChqDt"))
            Next
        End Sub

        Protected Overrides Sub FnLoadDetails(ByVal StrKind As String)
            Dim ArrKeys() As String = FnKeys()
            Dim dtRows As DataTable = ObjWELNONO.FnGetDataTable("SELECT CommAmt, ChqNo, ChqDt FROM INS_tCommsnRows WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind=@p3 ORDER BY SlNo",
                ArrKeys(0), ArrKeys(1), ArrKeys(2), StrKind)
            FnSetFld("GrdCommsn_GrdXml", FnGridXml(dtRows))
            FnSetFld("GrdCommsn_GridRecCnt", dtRows.Rows.Count)
            FnSetFld("GrdCommsn_DelRows", "")
        End Sub

        Protected Overrides Sub FnMoveDetails(ByVal StrFrom As String, ByVal StrTo As String)
            FnMoveRows("INS_tCommsnRows", StrFrom, StrTo)
        End Sub
#End Region

        ''' <summary>The account typed (TXTAcctID) brings the policy's details; an account without a policy is refused.</summary>
        Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal StrCtlName As String, ByVal StrEventName As String, ByVal blnAllowOverride As Boolean) As String()
            FnParse(StrXml)
            FnFillDescriptions()
            If StrCtlName = "TXTAcctID" AndAlso FnPolicy() Is Nothing Then Return FnFail("INS021")
            Return FnReply("-1")
        End Function
    End Class
End Namespace
