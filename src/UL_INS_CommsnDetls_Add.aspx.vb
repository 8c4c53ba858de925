Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports WELNONO.OM_Insurance
Imports WELNONOFRW.FRW
Imports System.Web.HttpServerUtility
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTAuditTrail

Partial Public Class UL_INS_CommsnDetls_Add
    Inherits Page

	#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' These fields are bound to the markup controls by their ID, so renaming a field or a control
    ''' ID without the other leaves the field Nothing at run time. They stay Protected so the page
    ''' class built from the markup can assign them.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' WithEvents lets handler methods attach with Handles clauses such as Handles
    ''' BtnParent.ServerClick. Each field's type has to match the kind of control the markup
    ''' declares under the same ID, or the page fails to build.
    ''' </summary>
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Xml1 and Xml2 are XML web controls. Each renders an XML document, optionally through an XSLT
    ''' transform, at its place in the page.
    ''' </summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    ''' <summary>
    ''' A Label writes its Text into the page without HTML encoding, so any text that comes from
    ''' input has to be encoded before it is assigned to msgvalue.
    ''' </summary>
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Hidden input buttons like this one raise ServerClick on the server only when client script
    ''' or the user submits the form through them.
    ''' </summary>
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden fields round-trip through the browser: script on the client can change Value, and the
    ''' server reads the posted value back on each postback.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' HdnErrMsgvalue and HdnErrMsgTxt are separate hidden fields with similar names, so each keeps
    ''' its own posted value.
    ''' </summary>
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Anything put in Hdnxml is HTML-encoded inside the value attribute when rendered, and the
    ''' browser posts the decoded text back.
    ''' </summary>
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These server-side table cells take text through InnerText, which is encoded, or InnerHtml,
    ''' which is written as-is.
    ''' </summary>
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' sbProcess is a Label, unlike the sb table cells around it, so it is set through Text rather
    ''' than InnerText or InnerHtml.
    ''' </summary>
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' btnAddToGRDGrdCommsn is an HTML input button, so its server event is ServerClick, not the
    ''' Click event of a WebControls button.
    ''' </summary>
    Protected WithEvents btnAddToGRDGrdCommsn As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CHKDisbToBr As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The DTXT fields are plain WebControls TextBoxes, separate from the TTtext fields with the
    ''' same suffix declared below.
    ''' </summary>
    Protected WithEvents DTXTAcctID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTInsCmpID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTPrdID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GRDGrdCommsn As Global.WELNONO.Grid
    Protected WithEvents HDNBusnsDate As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNNewOprBDate As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Although they are named LBL, these five fields are TextBox controls, not Labels. They are
    ''' read and written through Text, and their posted values are restored on each postback.
    ''' </summary>
    Protected WithEvents LBLPolicyDescr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPolicyNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPremAmount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPremFreq As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLSumAssured As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each L-prefixed label carries the suffix of an input control ID, such as LTXTAcctID for
    ''' TXTAcctID. Date controls add _TEXT, as in LTTDBusnsDt_TEXT for TTDBusnsDt.
    ''' </summary>
    Protected WithEvents LCHKDisbToBr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPolicyDescr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPolicyNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPremAmount As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPremFreq As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLSumAssured As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LMULRemarks As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDBusnsDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDChqDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDDisbDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDLstPremDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNCommAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNLstPremAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTChqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInsCmpID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MULRemarks As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TTDBusnsDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDChqDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDDisbDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDLstPremDt As Global.TTDateWeb.TTControl.TTDateWeb
    ''' <summary>
    ''' There is one TTFTXT button each for AcctID, BrID, InsCmpID and PrdID, the same suffixes the
    ''' DTXT text boxes use.
    ''' </summary>
    Protected WithEvents TTFTXTAcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTInsCmpID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCommAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNLstPremAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTChqNo As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTInsCmpID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    Protected WithEvents VGRDGrdCommsn As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The V-prefixed labels follow the same naming pattern as the L labels, one per input control
    ''' including the grid and the check box.
    ''' </summary>
    Protected WithEvents VTTDBusnsDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDChqDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDDisbDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDLstPremDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCommAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNLstPremAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTChqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTInsCmpID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' divDet and divKeyF are server-side div elements; setting Visible to False leaves a div and
    ''' all of its children out of the rendered page.
    ''' </summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents VCHKDisbToBr As Global.System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

	#End Region

	#Region "Private Declarations"
    ''' <summary>
    ''' ASP.NET builds a new page instance for every request, so each object created here is new per
    ''' request. No private field keeps its value across postbacks; anything that must survive has
    ''' to go through a control, a hidden field or view state.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Field initializers run in declaration order, so objUIFunctions must be declared above this
    ''' line. If it were moved below, it would still be Nothing when FnGetDelimiter is called, and
    ''' building the page would fail with a NullReferenceException.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    ''' <summary>
    ''' strlang starts as Nothing on every request until code assigns it.
    ''' </summary>
    Private strlang As String
    ''' <summary>
    ''' dsXML is a new, empty DataSet with no tables on each request.
    ''' </summary>
    Private dsXML As New DataSet
    ''' <summary>
    ''' This starts as an empty ERRMSG element rather than an empty string, so the value is
    ''' well-formed XML before any error text is added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' blnAllowOverride is reset to False on every request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String
    ''' <summary>
    ''' Each helper object from here down is built while the page object itself is being
    ''' constructed, on every request, whether or not the request uses it. If one of these
    ''' constructors throws, the page fails before any of its events run.
    ''' </summary>
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' StrScrType is reset to Nothing on every request, while the HdnScrType hidden field keeps
    ''' whatever value the browser posts.
    ''' </summary>
    Dim StrScrType As String
    Dim objOMan As New OM_Insurance.OM_CommsnDetls
    Private ActionTag As String
    ''' <summary>
    ''' These types are written with full namespace paths rather than relying on the Imports at the
    ''' top of the file.
    ''' </summary>
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    ''' <summary>
    ''' blnHasChildPage starts False on each request.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are plain literals, so renaming either .aspx file means updating these
    ''' values by hand. Both name this page itself, whose view mode (ProcViewPgOpenAction) shows a record.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_INS_CommsnDetls_Add.aspx"
    ''' <summary>
    ''' This is kept as a separate field from StrOpenPageName, so either one can be changed without
    ''' touching the other.
    ''' </summary>
    Dim StrAddPageName As String = "UL_INS_CommsnDetls_Add.aspx"
	#End Region

    ''' <summary>
    ''' VB runs the field initializers above after MyBase.New and before the rest of this
    ''' constructor. Any code added here can therefore rely on those fields already holding their
    ''' objects.
    ''' </summary>
    Public Sub New()
        ' This calls Page's parameterless constructor, which is what VB calls anyway if a
        ' constructor leaves this line out.
        MyBase.New()
    End Sub

End Class
