Imports System.Net
Imports WELNONO.OM_Insurance
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage

''' <summary>The insurance commission screen driven over HTTP as a browser posts it.</summary>
<Collection("Site")>
Public Class CommsnDetlsTests
    Private ReadOnly objSite As SiteFixture
    ''' <summary>
    ''' The query string carries the same four parameters that UI_login builds for each menu link
    ''' (ACR, MID, SCR, MPT), but ACR is given directly here instead of being read from the job
    ''' role's rights.
    ''' </summary>
    Private Const StrPage As String = "/UL_INS_CommsnDetls_Add.aspx?ACR=NMDVZLFGCARUHP&MID=M103&SCR=INSCOMMSN&MPT=Main"
    ''' <summary>
    ''' Two grid rows whose amounts add up to 1000 + 250.5 = 1250.5; the checker later reads this
    ''' total back as TTNCommAmt.
    ''' </summary>
    Private Const StrRows As String = "<ROWS><ROW><CommAmt>1000</CommAmt><ChqNo>CH1</ChqNo><ChqDt>10/12/2026</ChqDt></ROW>" &
        "<ROW><CommAmt>250.5</CommAmt><ChqNo>CH2</ChqNo><ChqDt>12/12/2026</ChqDt></ROW></ROWS>"

    Public Sub New(ByVal objFixture As SiteFixture)
        objSite = objFixture
    End Sub

    ''' <summary>
    ''' Opens a web session for the given user id straight on the commission page.
    ''' </summary>
    Private Function FnOpen(ByVal StrUsrId As String) As WebSession
        Return WebSession.FnOpen(objSite.BaseUrl, StrUsrId, StrPage)
    End Function

    <Fact>
    Public Sub CommissionOfAPolicyAccountGoesThroughItsCycle()
        ' The maker first opens the InstanceEntTests page to add a policy on account 1005, because
        ' the commission screen refuses an account without a policy.
        Dim objMaker As WebSession = WebSession.FnOpen(objSite.BaseUrl, "MAKER1", InstanceEntTests.StrPage)
        InstanceEntTests.FnAddPolicy(objMaker, "1005")
        objMaker.GetPage(StrPage)
        Assert.Equal("14/12/2026", objMaker.Value("HDNBusnsDate"))
        ' Posting the account keys alone fills the policy labels, with no toolbar action; the
        ' values come from the policy just added.
        objMaker.Post("TXTAcctID", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("Endowment Life Plan", objMaker.Value("LBLPolicyDescr"))
        Assert.Equal("500000", objMaker.Value("LBLSumAssured"))
        Assert.Equal("Yearly", objMaker.Value("LBLPremFreq"))

        ' N starts a new commission for the keys, and the date field defaults to the page's
        ' business date.
        objMaker.Toolbar("N", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("14/12/2026", objMaker.Value("TTDBusnsDt"))
        ' C confirms the entry with the company and the grid, whose rows travel as XML in the
        ' GRDGrdCommsn$XML field.
        objMaker.Toolbar("C", "TXTInsCmpID", "IC01", "GRDGrdCommsn$XML", StrRows)
        Assert.Contains("waits for authorisation", objMaker.Message())
        ' Z is sent after each finished action and before keys are entered for the next one; the
        ' whole test follows this pattern.
        objMaker.Toolbar("Z")

        ' A second user, CHECKER1, opens the pending record, so authorisation happens under a
        ' different user from the one who confirmed.
        Dim objChecker As WebSession = FnOpen("CHECKER1")
        objChecker.Toolbar("U", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("Unauthorised", objChecker.Cell("sbRecStatus"))
        ' The stored amount is the sum of the posted rows, 1000 + 250.5, not a value typed into
        ' the form.
        Assert.Equal("1250.5", objChecker.Value("TTNCommAmt"))
        Assert.Contains("<ChqNo>CH2</ChqNo>", objChecker.Value("GRDGrdCommsn$XML"))
        objChecker.Toolbar("A")
        Assert.Contains("authorised", objChecker.Message())
        objChecker.Toolbar("Z")

        ' View mode is this page's own; M from there modifies the record.
        objChecker.Toolbar("V", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("V", objChecker.Value("ToolTxt"))
        Assert.Equal("Lanka Life Assurance", objChecker.Value("DTXTInsCmpID"))
        ' M pressed while in V mode switches the same record into modify mode without entering the
        ' keys again.
        objChecker.Toolbar("M")
        Assert.Equal("M", objChecker.Value("ToolTxt"))
        ' F saves the remarks as a draft; G later recalls that draft for the same keys, as the
        ' next assertion shows.
        objChecker.Toolbar("F", "MULRemarks", "Paid late")
        Assert.Contains("draft is saved", objChecker.Message())
        objChecker.Toolbar("Z")
        objChecker.Toolbar("G", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("Paid late", objChecker.Value("MULRemarks"))
        ' The checker confirms a change that replaces both rows with a single 2000 row, cheque
        ' CH3; it stays pending until another user authorises it.
        objChecker.Toolbar("C", "GRDGrdCommsn$XML", "<ROWS><ROW><CommAmt>2000</CommAmt><ChqNo>CH3</ChqNo><ChqDt>13/12/2026</ChqDt></ROW></ROWS>")
        Assert.Contains("waits for authorisation", objChecker.Message())
        objChecker.Toolbar("Z")

        objMaker.Toolbar("Z")
        ' The maker authorises the change CHECKER1 confirmed, mirroring the first authorisation
        ' with the roles swapped.
        objMaker.Toolbar("U", InstanceEntTests.FnKeys("1005"))
        objMaker.Toolbar("A")
        objMaker.Toolbar("Z")
        ' H shows the history version, which keeps the earlier total of 1250.5 rather than the new
        ' 2000.
        objMaker.Toolbar("H", InstanceEntTests.FnKeys("1005"))
        Assert.Equal("History", objMaker.Cell("sbRecStatus"))
        Assert.Equal("1250.5", objMaker.Value("TTNCommAmt"))

        objMaker.Toolbar("Z")
        objMaker.Toolbar("M", InstanceEntTests.FnKeys("1005"))
        ' P prints the record; the page answers with a script that opens the report in a new
        ' window.
        objMaker.Toolbar("P")
        ' The regex captures the first single-quoted argument of window.open, which is the
        ' report's relative URL; it is then fetched directly against the site's base URL.
        Dim StrReport As String = Text.RegularExpressions.Regex.Match(objMaker.Page, "window.open\('([^']*)'").Groups(1).Value
        Assert.Contains("CH3", New WebClient().DownloadString(objSite.BaseUrl & StrReport))

        ' A rejected change leaves the authorised version; D deletes the record.
        objMaker.Toolbar("C", "TXTInsCmpID", "IC02")
        objMaker.Toolbar("Z")
        objChecker.Toolbar("U", InstanceEntTests.FnKeys("1005"))
        objChecker.Toolbar("R")
        Assert.Contains("rejected", objChecker.Message())
        objChecker.Toolbar("Z")
        objChecker.Toolbar("M", InstanceEntTests.FnKeys("1005"))
        ' After the rejection, modify mode shows the authorised company IC01, not the rejected
        ' IC02.
        Assert.Equal("IC01", objChecker.Value("TXTInsCmpID"))
        objChecker.Toolbar("Z")
        objChecker.Toolbar("D", InstanceEntTests.FnKeys("1005"))
        Assert.Contains("deleted", objChecker.Message())
        objChecker.Toolbar("Z")
        ' Once the record is deleted, fetching it again gives the no-record message.
        objChecker.Toolbar("M", InstanceEntTests.FnKeys("1005"))
        Assert.Contains("No record exists", objChecker.Message())
    End Sub

    <Fact>
    Public Sub AnAccountWithoutAPolicyAndAnEmptyKeyShowTheirMessages()
        Dim objWeb As WebSession = FnOpen("MAKER1")
        ' Empty keys are refused with a message, before any account is looked up.
        objWeb.Toolbar("N", InstanceEntTests.FnKeys(""))
        Assert.Contains("Enter the branch, product and account.", objWeb.Message())
        objWeb.Toolbar("Z")
        ' Account 1003 has no policy, so the message arrives together with an empty VALIDATIONS
        ' element.
        objWeb.Post("TXTAcctID", InstanceEntTests.FnKeys("1003"))
        Assert.Contains("No policy has been entered for this account.", objWeb.Message())
        Assert.Contains("<VALIDATIONS />", objWeb.Message())
    End Sub
End Class

''' <summary>The commission business object's rules, through its requests as the page sends them.</summary>
Public Class CommsnDetlsRuleTests
    ''' <summary>
    ''' The business object and message builder are called directly, with no page or HTTP in
    ''' between.
    ''' </summary>
    Private ReadOnly objOM As New OM_CommsnDetls
    Private ReadOnly objMsg As New clsXMLMessage

    ''' <summary>
    ''' Each test gets a fresh database, plus a policy for account 1001 only, so account 1002 has
    ''' none; PremFreq 'M' comes back as "Monthly".
    ''' </summary>
    Public Sub New()
        FnUseFreshDb()
        Call New clsWELNONO().FnExecuteNonQuery("INSERT INTO INS_tInstEnt (BrID, PrdID, AcctID, RecKind, PolicyID, PremFreq, SumAssured, PremAmount) VALUES ('BR01', 'SB', '1001', 'A', 'POL02', 'M', 90000, 1200)")
    End Sub

    ''' <summary>Sends a commission of the account to FnSetToDB (or FnFetchFrmDB) under the tag; the reply's code, message and dataset.</summary>
    Private Function FnSend(ByVal StrTag As String, ByVal StrAcct As String, ByVal StrCmp As String, ByVal StrRows As String, ByRef dsBack As DataSet, ByRef StrErr As String) As String
        ' Builds the DETAIL dataset the way the page posts it: one row in the main table and one
        ' control row for the grid.
        Dim dsFlds As New DataSet("DETAIL")
        Dim dtMain As DataTable = dsFlds.Tables.Add("INS_tCommsnDetls")
        For Each StrCol As String In {"BrID", "PrdID", "AcctID", "DAcctID", "CommAmt", "InsCmpID", "DInsCmpID", "PolicyDescr", "SumAssured", "PremAmount", "PremFreq", "PolicyNo"}
            dtMain.Columns.Add(StrCol)
        Next
        ' Only the first six columns get values (DAcctID and CommAmt are empty); the other columns
        ' stay null, and the reply fills them in.
        dtMain.Rows.Add("BR01", "SB", StrAcct, "", "", StrCmp)
        Dim dtControl As DataTable = dsFlds.Tables.Add("TBLCONTROL")
        dtControl.Columns.Add("GrdCommsn_GrdXml")
        dtControl.Columns.Add("GrdCommsn_GridRecCnt", GetType(Int32))
        ' The record count is sent as 0; the business object recounts the rows, giving 2 on the
        ' fetch in the second test.
        dtControl.Rows.Add(StrRows, 0)
        ' The schema is set from this dataset so that FuncGetXMLString can parse the reply into
        ' the same tables.
        objOM.ScrXmlSchema = dsFlds.GetXmlSchema()
        Dim ColnEntVar() As Collection = {FrameworkTests.FnEntity("evOprtnTag", StrTag), FrameworkTests.FnEntity("evUsrId", "MAKER1"),
            FrameworkTests.FnEntity("evDateTime", "14/12/2026  10:00"), FrameworkTests.FnEntity("evUsrBrwLang", "EN"),
            FrameworkTests.FnEntity("evRecStatus", ""), FrameworkTests.FnEntity("evRecModifiedStatus", ""),
            FrameworkTests.FnEntity("evModifiedBy", ""), FrameworkTests.FnEntity("evModifiedDate", "")}
        Dim StrRequest As String = objMsg.FuncSetXMLString(ColnEntVar, dsFlds, "<ERRMSG></ERRMSG>")
        ' Tag U is routed to FnFetchFrmDB and every other tag to FnSetToDB; element 0 of the reply
        ' is the code and element 1 is the XML.
        Dim ArrReply() As String = If(StrTag = "U", objOM.FnFetchFrmDB(StrRequest, False), objOM.FnSetToDB(StrRequest, False))
        objMsg.FuncGetXMLString(ArrReply(1), ColnEntVar, dsBack, StrErr, objOM.ScrXmlSchema)
        Return ArrReply(0)
    End Function

    <Fact>
    Public Sub ConfirmNeedsAPolicyACompanyWithAnAmountAndAKnownCompany()
        Dim dsBack As DataSet = Nothing, StrErr As String = Nothing
        Const StrRow As String = "<ROWS><ROW><CommAmt>100</CommAmt></ROW></ROWS>"
        ' Any code other than "-1" marks a refused request, and the reason comes back in StrErr.
        Assert.NotEqual("-1", FnSend("NC", "1002", "IC01", StrRow, dsBack, StrErr))
        Assert.Contains("No policy has been entered", StrErr)
        ' A blank company is refused even though a row carries an amount.
        FnSend("NC", "1001", "", StrRow, dsBack, StrErr)
        Assert.Contains("Enter the commission amount and the insurance company.", StrErr)
        FnSend("NC", "1001", "IC99", StrRow, dsBack, StrErr)
        Assert.Contains("The insurance company is not known.", StrErr)
    End Sub

    <Fact>
    Public Sub TheCommissionIsTheTotalOfItsRowsWhichComeBackWithThePolicyDetails()
        Dim dsBack As DataSet = Nothing, StrErr As String = Nothing
        ' The amount sent in the main row is empty; the reply carries the row total, 60 + 15.5 =
        ' 75.5.
        Assert.Equal("-1", FnSend("NC", "1001", "IC02", "<ROWS><ROW><CommAmt>60</CommAmt><ChqNo>A1</ChqNo></ROW><ROW><CommAmt>15.5</CommAmt><ChqNo>A2</ChqNo></ROW></ROWS>", dsBack, StrErr))
        Assert.Equal("75.5", dsBack.Tables("INS_tCommsnDetls").Rows(0)("CommAmt"))
        ' The fetch sends no company and no rows, so the company, the policy details and the grid
        ' XML all come from the record stored by NC and the policy row inserted in the
        ' constructor.
        Assert.Equal("-1", FnSend("U", "1001", "", "", dsBack, StrErr))
        Dim drBack As DataRow = dsBack.Tables("INS_tCommsnDetls").Rows(0)
        Assert.Equal("IC02", drBack("InsCmpID"))
        Assert.Equal("Home Protection Plan", drBack("PolicyDescr"))
        Assert.Equal("Monthly", drBack("PremFreq"))
        Assert.Equal("90000", drBack("SumAssured"))
        Assert.Contains("<ChqNo>A2</ChqNo>", dsBack.Tables("TBLCONTROL").Rows(0)("GrdCommsn_GrdXml"))
        Assert.Equal(2, dsBack.Tables("TBLCONTROL").Rows(0)("GrdCommsn_GridRecCnt"))
    End Sub
End Class
