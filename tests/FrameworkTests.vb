Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper
Imports TTUIFunctions.FRW

Public Class FrameworkTests
    Public Sub New()
        ' xUnit builds a new instance for each test, so every test here gets its own database file
        ' name and the seed script set by FnUseFreshDb.
        FnUseFreshDb()
    End Sub

    ''' <summary>
    ''' Builds the collection shape the message class reads for each entity variable: the value
    ''' under the key "INNERTEXT" and the variable's name under "NAME".
    ''' </summary>
    Friend Shared Function FnEntity(ByVal StrName As String, ByVal StrValue As String) As Collection
        Dim objCol As New Collection
        objCol.Add(StrValue, "INNERTEXT")
        objCol.Add(StrName, "NAME")
        Return objCol
    End Function

    <Fact>
    Public Sub XmlMessageRoundTripKeepsValuesRowsAndErrMsg()
        Dim dsFlds As New DataSet("DETAIL")
        Dim dtMain As DataTable = dsFlds.Tables.Add("INS_tInstEnt")
        dtMain.Columns.Add("AcctID")
        dtMain.Columns.Add("DurationYrs", GetType(Double))
        dtMain.Columns.Add("AccountDet")
        ' AccountDet is stored encoded, so the CRLF, angle brackets, ampersand and percent sign
        ' survive the XML message. The test decodes it again on the way back to compare.
        dtMain.Rows.Add("1001", 5.0, New Encoder().Encode("line one" & vbCrLf & "line <two> & 100%"))
        ' The schema goes back into FuncGetXMLString so that DurationYrs is rebuilt as a Double,
        ' which is why 5.0 compares equal after the round trip.
        Dim StrSchema As String = dsFlds.GetXmlSchema()
        Dim ColnEntVar() As Collection = {FnEntity("evOprtnTag", "N"), FnEntity("evRecStatus", "U")}
        Dim objMsg As New clsXMLMessage
        Dim StrXml As String = objMsg.FuncSetXMLString(ColnEntVar, dsFlds, objMsg.FnErrMsg("Saved & done", "PROCESS"))

        ' The page's own collection and dataset are rebuilt from the reply.
        Dim ColnBack() As Collection = {FnEntity("evOprtnTag", "Z"), FnEntity("evRecStatus", "")}
        Dim dsBack As DataSet = Nothing
        Dim StrErr As String = Nothing
        ' ColnBack starts as "Z" and "", so the asserts show its values are overwritten from the
        ' reply. The test also expects the dataset and error string, both Nothing here, to be
        ' filled in.
        objMsg.FuncGetXMLString(StrXml, ColnBack, dsBack, StrErr, StrSchema)

        Assert.Equal("N", ColnBack(0)("INNERTEXT"))
        Assert.Equal("U", ColnBack(1)("INNERTEXT"))
        Assert.Equal(1, dsBack.Tables("INS_tInstEnt").Rows.Count)
        Assert.Equal(5.0, dsBack.Tables("INS_tInstEnt").Rows(0)("DurationYrs"))
        Assert.Equal("line one" & vbCrLf & "line <two> & 100%", New Encoder().Decode(dsBack.Tables("INS_tInstEnt").Rows(0)("AccountDet")))
        ' The error block keeps the ampersand escaped as &amp; and carries its type "PROCESS" as
        ' an empty element.
        Assert.Equal("<ERRMSG><MSGVALUE>Saved &amp; done</MSGVALUE><PROCESS /></ERRMSG>", StrErr)
    End Sub

    <Fact>
    Public Sub MenuRightsRefuseARoleWithoutTheMenuAndAllowOneWithIt()
        Dim objSec As New WELNONO.SAM.ClsSecurity
        ' {"-1", ""} is the allowed answer: MAKER1 with role OPR may open menu M101. TELLER1 with
        ' TLR gets another first element and a text holding "no rights" and an empty VALIDATIONS
        ' element.
        Assert.Equal({"-1", ""}, objSec.FuncisMnuValid("S1", "MAKER1", "M101", "", "BR01", "OPR", "<ERRMSG></ERRMSG>"))
        Dim ArrRefused() As String = objSec.FuncisMnuValid("S1", "TELLER1", "M101", "", "BR01", "TLR", "<ERRMSG></ERRMSG>")
        Assert.NotEqual("-1", ArrRefused(0))
        Assert.Contains("no rights", ArrRefused(1))
        Assert.Contains("<VALIDATIONS />", ArrRefused(1))
    End Sub

    <Fact>
    Public Sub GetItOpensAKnownCodeWithItsModeAndKeysAndRefusesOthers()
        Dim objUI As New clsUIFunctions
        ' "INSENT/V/BR01/SB/1001" splits on "/" into five parts: the code, the mode V, and the
        ' last three joined back as KeyFields. SplitLength counts all five. HasValues is -1, VB's
        ' True as a number. An unknown code, or a user without rights, gives Nothing.
        Dim coColn As Collection = objUI.FnGetItCommon("INSENT/V/BR01/SB/1001", "INSCOMMSN", "MAKER1", "OPR")
        Assert.Equal(-1, coColn("HasValues"))
        Assert.Equal("INSINSTENT", coColn("ScreenId"))
        Assert.Equal("V", coColn("Mode"))
        Assert.Equal("BR01/SB/1001", coColn("KeyFields"))
        Assert.Equal(5, coColn("SplitLength"))
        Assert.StartsWith("/UL_INS_InstanceEnt_Add.aspx?ACR=NMDVZLFGCARUHP&MID=M101&SCR=INSINSTENT", coColn("PageType"))
        Assert.Null(objUI.FnGetItCommon("NOSUCH", "INSCOMMSN", "MAKER1", "OPR"))
        Assert.Null(objUI.FnGetItCommon("INSENT", "INSCOMMSN", "TELLER1", "TLR"))
    End Sub

    <Fact>
    Public Sub CaptionLookupFallsBackToTheBranchLanguageThenToEmpty()
        Dim objTdll As New StrManip
        ' The FR lookup gives back the same caption, which is the fallback the test's name
        ' describes. An unknown field key, or the MSG type for a caption key, gives "".
        Assert.Equal("Policy Instance Entry", objTdll.FNReadResource("M101_PGCaption", "EN", "CAPTION"))
        Assert.Equal("Policy Instance Entry", objTdll.FNReadResource("M101_PGCaption", "FR", "CAPTION"))
        Assert.Equal("", objTdll.FNReadResource("M101_NoSuchField", "EN", "CAPTION"))
        Assert.Equal("", objTdll.FNReadResource("M101_PGCaption", "EN", "MSG"))
    End Sub
End Class
