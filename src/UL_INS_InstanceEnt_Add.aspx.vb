' Declares the server-side controls and the per-request working fields of an ASP.NET page class
' that derives from System.Web.UI.Page. The page framework binds each Protected WithEvents field
' to the control in the page markup with the same ID, so field names must match those IDs exactly.
' The private fields further down are built by their initializers when the page object is
' constructed. A new page object is constructed on each request, so none of those fields keeps its
' value across a postback by itself; values that must survive between requests have to travel in
' the hidden inputs or in control state.
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW
Imports System.Xml
Imports System.Web
Imports WELNONOFRW.FRW
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers attach to these buttons through Handles clauses. A field whose name
    ''' no longer matches a control ID in the markup stays Nothing at run time.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their Value back with the form, so they carry small strings across round
    ''' trips. Because they render as input elements, script running in the browser can also read
    ''' and change them.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents ADDADDRESS As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ADDNomineeAdd As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAddToGRDNomineeDetails As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Web Forms DropDownList and CheckBox controls keep their items and selection in view state
    ''' across postbacks, unlike the plain private fields declared later in this class.
    ''' </summary>
    Protected WithEvents CBOPremFreq As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOTitle As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CHKIfExist As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKRepAgent As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The DTXT text boxes are server TextBox controls whose Text is restored from the posted form
    ''' data on each postback.
    ''' </summary>
    Protected WithEvents DTXTAcctID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTAgentID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBrId_SAM_tBrMst As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTCusBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTCusID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTDDCID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTNominID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTPolicyID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTPrdID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GRDNomineeDetails As Grid
    Protected WithEvents HDNCusAdd As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNHdnBusnsDt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNHdnMnuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNHdnRead As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNNomAdd As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Label text is kept in view state, so a value set on the first load is still shown on later
    ''' postbacks unless code overwrites it.
    ''' </summary>
    Protected WithEvents VTTNDurationYrs As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNPremAmount As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAgentID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTApplnLName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId_SAM_tBrMst As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCusBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCusID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDDCID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTNominID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTNominReln As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPolicyID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPolicyTypeID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_AccountDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_PolicyDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_LoanDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_NomineeDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' These are server-side generic HTML elements, so code can change their attributes or Visible
    ''' property. An element with Visible set to False is not rendered into the response at all.
    ''' </summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

#Region "PAGE LEVEL VARIABLES"
    ''' <summary>
    ''' Must stay above StrSeperator. VB runs field initializers in declaration order, so if
    ''' StrSeperator came first, objUIFunctions would still be Nothing and constructing the page
    ''' would throw.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched once per page instance, using the key "GetIt". Its actual value
    ''' comes from FnGetDelimiter and is not fixed in this class.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String

    ''' <summary>
    ''' Created empty when the page is constructed; anything loaded into it lasts only for the
    ''' current request.
    ''' </summary>
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so it is well-formed XML even
    ''' before any message is placed in it.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"

    ''' <summary>
    ''' Dim at class level declares a Private field. This flag starts as False on every request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Private StrRtnErrMsg As String
    Private StrXmlCaption As String
    Private StrDetXmlSchema As String
    ''' <summary>
    ''' Not created here, so it is Nothing until assigned. Reading its Tables before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim dsFlds As DataSet

    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declares an array of Collection without giving it a size, so the array itself is Nothing
    ''' until it is allocated by ReDim or assigned.
    ''' </summary>
    Dim ColnEntVar As Collection()
    Private StrScrType As String
    Dim objOMan As New OM_INSInstanceEnt
    ''' <summary>
    ''' An uninitialized Boolean field defaults to False, so IsChildPage reads False until it is set
    ''' during the request.
    ''' </summary>
    Dim IsChildPage As Boolean
    Private ActionTag As String
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New FRW.TTDeveloper.StrManip
    Private objEncoder As New FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Page file names kept as plain strings. StrAddPageName names this page's own .aspx file, so
    ''' renaming that file means updating this value too.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_INS_InstanceEnt_View.aspx"
    Dim StrAddPageName As String = "UL_INS_InstanceEnt_Add.aspx"

#End Region

End Class
