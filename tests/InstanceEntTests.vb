Imports System.Net

''' <summary>
''' xUnit shares one SiteFixture, meaning one running site and one database, across every class
''' marked Collection("Site"), and runs those tests one after another. Data left by one test stays
''' for the next, so each test works on its own account numbers.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>The policy instance entry screen driven over HTTP as a browser posts it.</summary>
<Collection("Site")>
Public Class InstanceEntTests
    Private ReadOnly objSite As SiteFixture
    ''' <summary>
    ''' The same ACR, MID and SCR query that FnGetItCommon is expected to build for INSENT, with
    ''' MPT=Main added.
    ''' </summary>
    Friend Const StrPage As String = "/UL_INS_InstanceEnt_Add.aspx?ACR=NMDVZLFGCARUHP&MID=M101&SCR=INSINSTENT&MPT=Main"
    ''' <summary>
    ''' The nominee grid's rows as posted in GRDNomineeDetails$XML. Each NomAdd holds an ADDRESS
    ''' document escaped as text, so it stays one string inside the row. Later asserts find "7
    ''' Station Road" in it.
    ''' </summary>
    Private Const StrNominees As String = "<ROWS><ROW><NominID>N01</NominID><NominReln>Wife</NominReln><Title>MRS</Title><Initial>K</Initial><ApplnLName>Perera</ApplnLName><BrId_SAM_tBrMst>BR01</BrId_SAM_tBrMst><NomAdd>&lt;ADDRESS&gt;&lt;ADDR&gt;&lt;Line1&gt;12 Lake Road&lt;/Line1&gt;&lt;/ADDR&gt;&lt;/ADDRESS&gt;</NomAdd></ROW>" &
        "<ROW><NominID>N02</NominID><NominReln>Son</NominReln><Title>MR</Title><Initial>A</Initial><ApplnLName>Perera</ApplnLName><BrId_SAM_tBrMst>BR01</BrId_SAM_tBrMst><NomAdd>&lt;ADDRESS&gt;&lt;ADDR&gt;&lt;Line1&gt;7 Station Road&lt;/Line1&gt;&lt;/ADDR&gt;&lt;/ADDRESS&gt;</NomAdd></ROW></ROWS>"

    Public Sub New(ByVal objFixture As SiteFixture)
        objSite = objFixture
    End Sub

    ''' <summary>
    ''' Each call makes a new cookie session, signs the user in and loads the entry page. This is
    ''' how maker and checker act as separate users.
    ''' </summary>
    Private Function FnOpen(ByVal StrUsrId As String) As WebSession
        Return WebSession.FnOpen(objSite.BaseUrl, StrUsrId, StrPage)
    End Function

    ''' <summary>
    ''' Flattened name, value pairs for Post's ParamArray. For example, FnKeys("2001", "LN") gives
    ''' {"TXTBrID", "BR01", "TXTPrdID", "LN", "TXTAcctID", "2001"}.
    ''' </summary>
    Friend Shared Function FnKeys(ByVal StrAcct As String, Optional ByVal StrPrd As String = "SB") As String()
        Return {"TXTBrID", "BR01", "TXTPrdID", StrPrd, "TXTAcctID", StrAcct}
    End Function

    ''' <summary>N with the policy and two nominees, then C: the entry waits for authorisation.</summary>
    Friend Shared Sub FnAddPolicy(ByVal objWeb As WebSession, ByVal StrAcct As String, Optional ByVal StrPrd As String = "SB")
        objWeb.Toolbar("N", FnKeys(StrAcct, StrPrd))
        ' N with the keys alone must show no message. An account that already exists is refused
        ' with a message instead, as the second add in the first test shows.
        Assert.Equal("", objWeb.Message())
        ' MULAccountDet carries a CRLF that must come back intact. HDNCusAdd and the grid XML are
        ' posted straight as hidden fields, as the page's own script would leave them.
        objWeb.Toolbar("C", "TXTPolicyID", "POL01", "TTNDurationYrs", "10", "CBOPremFreq", "Y", "TTNSumAssured", "500000",
                       "TTNPremAmount", "25000", "TXTAgentID", "AG01", "MULAccountDet", "House at Kandy" & vbCrLf & "Second line",
                       "GRDNomineeDetails$XML", StrNominees, "HDNCusAdd", "<ADDRESS><ADDR><Line1>1 New Road</Line1></ADDR></ADDRESS>")
        Assert.Contains("waits for authorisation", objWeb.Message())
        ' Every completed action is followed by Z before the next letter that comes with keys.
        objWeb.Toolbar("Z")
    End Sub

    <Fact>
    Public Sub PolicyIsAddedAuthorisedChangedAndItsHistoryShowsTheEarlierVersion()
        Dim objMaker As WebSession = FnOpen("MAKER1")
        FnAddPolicy(objMaker, "1001")
        objMaker.Toolbar("U", FnKeys("1001"))
        ' U opens the pending entry. LBLInsExpDt and DTXTPolicyID were never posted, so their
        ' values come from the server's own lookups for POL01 and the posted terms.
        Assert.Equal("Unauthorised", objMaker.Cell("sbRecStatus"))
        Assert.Equal("14/12/2036", objMaker.Value("LBLInsExpDt"))
        Assert.Equal("Endowment Life Plan", objMaker.Value("DTXTPolicyID"))
        Assert.Contains("<NominID>N02</NominID>", objMaker.Value("GRDNomineeDetails$XML"))
        Assert.Contains("7 Station Road", objMaker.Value("GRDNomineeDetails$XML"))
        Assert.Contains("1 New Road", objMaker.Value("HDNCusAdd"))
        ' WebSession trims only leading CR and LF from a textarea, so the inner CRLF is compared
        ' as posted.
        Assert.Equal("House at Kandy" & vbCrLf & "Second line", objMaker.Value("MULAccountDet"))

        Dim objChecker As WebSession = FnOpen("CHECKER1")
        objChecker.Toolbar("U", FnKeys("1001"))
        objChecker.Toolbar("A")
        Assert.Contains("authorised", objChecker.Message())

        ' M opens the authorised record. Changing the premium to 30000 leaves a modified version
        ' pending, which the checker sees as sbRecModifiedStatus "Y".
        objMaker.Toolbar("M", FnKeys("1001"))
        Assert.Equal("Authorised", objMaker.Cell("sbRecStatus"))
        objMaker.Toolbar("C", "TTNPremAmount", "30000")
        objMaker.Toolbar("Z")
        objChecker.Toolbar("Z")
        objChecker.Toolbar("U", FnKeys("1001"))
        Assert.Equal("Y", objChecker.Cell("sbRecModifiedStatus"))
        objChecker.Toolbar("A")
        objChecker.Toolbar("Z")
        ' Once the change is authorised, H shows the earlier version, so the premium reads 25000
        ' rather than 30000.
        objChecker.Toolbar("H", FnKeys("1001"))
        Assert.Equal("History", objChecker.Cell("sbRecStatus"))
        Assert.Equal("25000", objChecker.Value("TTNPremAmount"))

        ' A second add of the same account is refused and the entry stays as typed.
        objChecker.Toolbar("Z")
        ' Adding account 1001 again gives a message with an empty VALIDATIONS element, and the
        ' typed account stays in its box.
        objChecker.Toolbar("N", FnKeys("1001"))
        Assert.Contains("<VALIDATIONS />", objChecker.Message())
        Assert.Equal("1001", objChecker.Value("TXTAcctID"))
    End Sub

    <Fact>
    Public Sub DraftComesBackThenTheRecordIsPrintedRejectedAndDeleted()
        Dim objMaker As WebSession = FnOpen("MAKER1")
        objMaker.Toolbar("N", FnKeys("1002"))
        ' F saves a draft with only the policy and premium. G with the same keys brings it back,
        ' and C then completes it with the remaining fields.
        objMaker.Toolbar("F", "TXTPolicyID", "POL02", "TTNPremAmount", "1200")
        Assert.Contains("draft is saved", objMaker.Message())
        objMaker.Toolbar("Z")
        objMaker.Toolbar("G", FnKeys("1002"))
        Assert.Equal("POL02", objMaker.Value("TXTPolicyID"))
        objMaker.Toolbar("C", "TTNDurationYrs", "5", "CBOPremFreq", "M")
        Assert.Contains("waits for authorisation", objMaker.Message())
        objMaker.Toolbar("Z")

        Dim objChecker As WebSession = FnOpen("CHECKER1")
        objChecker.Toolbar("U", FnKeys("1002"))
        objChecker.Toolbar("A")
        objChecker.Toolbar("Z")
        objChecker.Toolbar("M", FnKeys("1002"))
        objChecker.Toolbar("P")
        ' P's reply opens the report through window.open('…'). The pattern takes the path inside
        ' the first quotes, and the test downloads it from the base URL to check the report text.
        Dim StrReport As String = Text.RegularExpressions.Regex.Match(objChecker.Page, "window.open\('([^']*)'").Groups(1).Value
        Assert.Contains("Home Protection Plan", New WebClient().DownloadString(objSite.BaseUrl & StrReport))

        ' A rejected change leaves the authorised version.
        objChecker.Toolbar("C", "TTNPremAmount", "9999")
        ' The checker's change to 9999 stays pending. The maker then opens it with U and rejects
        ' it with R, so M shows the authorised 1200 again.
        objChecker.Toolbar("Z")
        objMaker.Toolbar("U", FnKeys("1002"))
        objMaker.Toolbar("R")
        Assert.Contains("rejected", objMaker.Message())
        objMaker.Toolbar("Z")
        objMaker.Toolbar("M", FnKeys("1002"))
        Assert.Equal("1200", objMaker.Value("TTNPremAmount"))

        objMaker.Toolbar("Z")
        objMaker.Toolbar("D", FnKeys("1002"))
        Assert.Contains("deleted", objMaker.Message())
        objMaker.Toolbar("Z")
        ' After D, M on the same keys finds nothing and says so.
        objMaker.Toolbar("M", FnKeys("1002"))
        Assert.Contains("No record exists", objMaker.Message())
    End Sub

    <Fact>
    Public Sub AuthorisingOnesOwnEntryAsksAndGoesOnWhenTheAnswerIsYes()
        Dim objMaker As WebSession = FnOpen("MAKER1")
        ' The LN product is used here. When the maker authorises their own entry, the reply holds
        ' an empty BREXCEPTIONS element and a 'yesno' prompt. Posting btnHdnErrMsg with
        ' HdnErrMsgvalue "Y" answers yes.
        FnAddPolicy(objMaker, "2001", "LN")
        objMaker.Toolbar("U", FnKeys("2001", "LN"))
        objMaker.Toolbar("A")
        Assert.Contains("<BREXCEPTIONS />", objMaker.Message())
        Assert.Contains("'yesno'", objMaker.Page)
        objMaker.Post("btnHdnErrMsg", "HdnErrMsgvalue", "Y")
        Assert.Contains("The record is authorised.", objMaker.Message())
    End Sub

    <Fact>
    Public Sub EnteringACustomerOrNomineeFillsTheirDetails()
        Dim objWeb As WebSession = FnOpen("MAKER1")
        ' Posting with the box itself as the event target runs its change handler, which fills the
        ' name box and the hidden address from the customer's record.
        objWeb.Post("TXTCusID", "TXTCusID", "C1002")
        Assert.Equal("Kamala Silva", objWeb.Value("DTXTCusID"))
        Assert.Contains("4 Temple Lane", objWeb.Value("HDNCusAdd"))
        objWeb.Post("TXTNominID", "TXTNominID", "N03")
        Assert.Equal("MISS", objWeb.Value("CBOTitle"))
        Assert.Equal("S", objWeb.Value("TXTInitial"))
        Assert.Equal("Silva", objWeb.Value("TXTApplnLName"))
        Assert.Equal("BR02", objWeb.Value("TXTBrId_SAM_tBrMst"))
        Assert.Contains("21 Beach Road", objWeb.Value("HDNNomAdd"))
        ' N99 is not a known nominee, so only the message is checked.
        objWeb.Post("TXTNominID", "TXTNominID", "N99")
        Assert.Contains("nominee is not known", objWeb.Message())
    End Sub

    <Fact>
    Public Sub AnEmptyKeyShowsItsMessageAndKeepsTheEntry()
        Dim objWeb As WebSession = FnOpen("MAKER1")
        ' An empty account shows the key message with an empty VALIDATIONS element, and the other
        ' keys keep their values.
        objWeb.Toolbar("N", "TXTBrID", "BR01", "TXTPrdID", "SB", "TXTAcctID", "")
        Assert.Contains("Enter the branch, product and account.", objWeb.Message())
        Assert.Contains("<VALIDATIONS />", objWeb.Message())
        Assert.Equal("SB", objWeb.Value("TXTPrdID"))

        ' A message whose text holds an ampersand shows as it is on a confirm.
        objSite.FnExecute("UPDATE SAM_tResource SET ResValue = @p0 WHERE ResKey = 'INS019'", "The agent is not known: check its code & branch.")
        objWeb.Toolbar("Z")
        objWeb.Toolbar("N", FnKeys("1003"))
        ' AG99 brings up the updated INS019 text. The ampersand is expected as &amp; inside the
        ' FnDispMsg call, because Message only undoes regex escapes, not HTML ones.
        objWeb.Toolbar("C", "TXTPolicyID", "POL01", "TTNDurationYrs", "10", "CBOPremFreq", "Y", "TTNPremAmount", "100", "TXTAgentID", "AG99")
        Assert.Contains("check its code &amp; branch.", objWeb.Message())
    End Sub

    <Fact>
    Public Sub MenuRightsCloseGetItAndTheErrorPage()
        ' The menu folders above the screens hold no screen id, as Close and the way up read them.
        objSite.FnExecute("UPDATE SAM_tMnuMst SET ScrId = NULL WHERE MnuType = 'M'")
        For Each StrScreen As String In {StrPage, "/UL_INS_InstanceEnt_View.aspx?ACR=NMDVZLFGCARUHP&MID=M102&SCR=INSINSTVIEW&MPT=Main",
                                         "/UL_INS_CommsnDetls_Add.aspx?ACR=NMDVZLFGCARUHP&MID=M103&SCR=INSCOMMSN&MPT=Main"}
            ' TELLER1 has no rights on any of the three screens: entry, view and commission.
            Dim objTeller As WebSession = WebSession.FnOpen(objSite.BaseUrl, "TELLER1", StrScreen)
            Assert.Contains("no rights", objTeller.Message())
            ' A refused user's post (an account typed, then a toolbar letter) runs no handler; the page goes up.
            objTeller.Toolbar("N", FnKeys("1003"))
            Assert.Equal("", objTeller.Message())
            Assert.Contains("FnLinkUp('/UI_login.aspx')", objTeller.Page)
            ' Answering the message through btnHdnErrMsg also leads up to the login page.
            objTeller.Post("btnHdnErrMsg")
            Assert.Contains("FnLinkUp('/UI_login.aspx')", objTeller.Page)
            ' Even MAKER1, who has rights, is led up to the login page by Close, because the menu
            ' folders now hold no screen id.
            Assert.Contains("FnLinkUp('/UI_login.aspx')", WebSession.FnOpen(objSite.BaseUrl, "MAKER1", StrScreen).Post("BtnClose"))
        Next

        Dim objWeb As WebSession = FnOpen("MAKER1")
        ' The code and mode are typed in lower case and still open the entry in N mode, filling
        ' the account and its name.
        objWeb.Post("btnGetIt", "txtGetIt", "insent/n/BR01/SB/1003")
        Assert.Equal("1003", objWeb.Value("TXTAcctID"))
        Assert.Equal("Sunil Fernando - Savings", objWeb.Value("LBLAcctLName"))

        ' A handler that fails (GetIt posted without its box) leads to the error page with the message.
        objWeb.Post("btnGetIt", "txtGetIt", Nothing)
        ' Passing Nothing makes Post remove txtGetIt from the form, so the handler fails and the
        ' browser ends on TTErrPage.aspx with the exception's text.
        Assert.Contains("TTErrPage.aspx", objWeb.Url)
        Assert.Contains("Error", objWeb.Page)
        Assert.Contains("Object reference not set", objWeb.Page)
    End Sub

    <Fact>
    Public Sub ViewShowsThePolicyAndItsToolbarActionsRunOnTheEntry()
        Dim objWeb As WebSession = FnOpen("MAKER1")
        ' No test adds account 1999, so V stays on the entry page with an empty VALIDATIONS
        ' message.
        objWeb.Toolbar("V", FnKeys("1999"))
        Assert.Contains("<VALIDATIONS />", objWeb.Message())
        Assert.Contains("UL_INS_InstanceEnt_Add.aspx", objWeb.Url)
        objWeb.Toolbar("Z")
        FnAddPolicy(objWeb, "1004")
        Dim objChecker As WebSession = FnOpen("CHECKER1")
        objChecker.Toolbar("U", FnKeys("1004"))
        objChecker.Toolbar("A")
        objChecker.Toolbar("Z")

        objWeb.Toolbar("V", FnKeys("1004"))
        ' V on an authorised record lands on the view page, where the values are read from the
        ' view's VLB and DVLB fields.
        Assert.Contains("UL_INS_InstanceEnt_View.aspx", objWeb.Url)
        Assert.Equal("Authorised", objWeb.Cell("sbRecStatus"))
        Assert.Equal("Endowment Life Plan", objWeb.Value("DVLBPolicyID"))
        Assert.Equal("25000", objWeb.Value("VLBPremAmount"))
        Assert.Equal("14/12/2036", objWeb.Value("VLBInsExpDt"))
        Assert.Equal("Ruwan Jayasinghe", objWeb.Value("DVLBAgentID"))
        Assert.Contains("<NominID>N02</NominID>", objWeb.Value("GRDNomineeDetails$XML"))

        ' M lands on the entry in modify mode; after the change is authorised, H from view mode
        ' shows the earlier version, and D deletes the record.
        objWeb.Toolbar("M")
        ' M without keys acts on the record shown in the view, and opens the entry with ToolTxt
        ' still holding "M".
        Assert.Contains("UL_INS_InstanceEnt_Add.aspx", objWeb.Url)
        Assert.Equal("M", objWeb.Value("ToolTxt"))
        Assert.Equal("POL01", objWeb.Value("TXTPolicyID"))
        objWeb.Toolbar("C", "TTNPremAmount", "26000")
        Assert.Contains("waits for authorisation", objWeb.Message())
        objWeb.Toolbar("Z")
        objChecker.Toolbar("U", FnKeys("1004"))
        objChecker.Toolbar("A")
        objWeb.Toolbar("V", FnKeys("1004"))
        Assert.Equal("26000", objWeb.Value("VLBPremAmount"))
        ' H from the view shows the version before the 26000 change, read from the entry's
        ' TTNPremAmount box.
        objWeb.Toolbar("H")
        Assert.Equal("History", objWeb.Cell("sbRecStatus"))
        Assert.Equal("25000", objWeb.Value("TTNPremAmount"))
        objWeb.Toolbar("Z")
        objWeb.Toolbar("V", FnKeys("1004"))
        ' D from the view, again without keys, deletes the record being shown.
        objWeb.Toolbar("D")
        Assert.Contains("deleted", objWeb.Message())
    End Sub
End Class
