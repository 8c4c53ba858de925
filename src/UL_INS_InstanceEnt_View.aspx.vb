Option Strict On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports TTtext.FRW
Imports TTUIFunctions.FRW.clsUIFunctions
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.DAL_WELNONO
Imports System.Web.Script.Serialization
Imports WELNONOFRW
Imports System.Web

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

    '''<summary>
    '''btnChildMnu control.
    '''</summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnParent control.
    '''</summary>
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnClose control.
    '''</summary>
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnHome control.
    '''</summary>
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''LTXTPrdID control.
    '''</summary>
    Protected WithEvents LTXTPrdID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTTitle control.
    '''</summary>
    Protected WithEvents LTXTTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBAcctLName control.
    '''</summary>
    Protected WithEvents LVLBAcctLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBAgentID control.
    '''</summary>
    Protected WithEvents LVLBAgentID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBAreaCd control.
    '''</summary>
    Protected WithEvents LVLBAreaCd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBCusID control.
    '''</summary>
    Protected WithEvents LVLBCusID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBDDCID control.
    '''</summary>
    Protected WithEvents LVLBDDCID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBDurationYrs control.
    '''</summary>
    Protected WithEvents LVLBDurationYrs As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBInsExpDt control.
    '''</summary>
    Protected WithEvents LVLBInsExpDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBInsStDt control.
    '''</summary>
    Protected WithEvents LVLBInsStDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBLoanAcctNo control.
    '''</summary>
    Protected WithEvents LVLBLoanAcctNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBLoantype control.
    '''</summary>
    Protected WithEvents LVLBLoantype As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBPolicyID control.
    '''</summary>
    Protected WithEvents LVLBPolicyID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBPolicyNo control.
    '''</summary>
    Protected WithEvents LVLBPolicyNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBPolicyTypeID control.
    '''</summary>
    Protected WithEvents LVLBPolicyTypeID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBPremAmount control.
    '''</summary>
    Protected WithEvents LVLBPremAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBPremFreq control.
    '''</summary>
    Protected WithEvents LVLBPremFreq As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LVLBSumAssured control.
    '''</summary>
    Protected WithEvents LVLBSumAssured As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MULAccountDet control.
    '''</summary>
    Protected WithEvents MULAccountDet As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TTFTXTAcctID control.
    '''</summary>
    Protected WithEvents TTFTXTAcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTBrID control.
    '''</summary>
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTPrdID control.
    '''</summary>
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TXTAcctID control.
    '''</summary>
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTApplnLName control.
    '''</summary>
    Protected WithEvents TXTApplnLName As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTBrID control.
    '''</summary>
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTBrId_SAM_tBrMst control.
    '''</summary>
    Protected WithEvents TXTBrId_SAM_tBrMst As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTInitial control.
    '''</summary>
    Protected WithEvents TXTInitial As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTNominID control.
    '''</summary>
    Protected WithEvents TXTNominID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTNominReln control.
    '''</summary>
    Protected WithEvents TXTNominReln As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTPrdID control.
    '''</summary>
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTTitle control.
    '''</summary>
    Protected WithEvents TXTTitle As Global.TTtext.FRW.TTtext

    '''<summary>
    '''VADDNomineeAdd control.
    '''</summary>
    Protected WithEvents VADDNomineeAdd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VGRDNomineeDetails control.
    '''</summary>
    Protected WithEvents VGRDNomineeDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VHDNNomAdd control.
    '''</summary>
    Protected WithEvents VHDNNomAdd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VLBAcctLName control.
    '''</summary>
    Protected WithEvents VLBAcctLName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBAgentID control.
    '''</summary>
    Protected WithEvents VLBAgentID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBAreaCd control.
    '''</summary>
    Protected WithEvents VLBAreaCd As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBCusID control.
    '''</summary>
    Protected WithEvents VLBCusID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBDDCID control.
    '''</summary>
    Protected WithEvents VLBDDCID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBDurationYrs control.
    '''</summary>
    Protected WithEvents VLBDurationYrs As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBInsExpDt control.
    '''</summary>
    Protected WithEvents VLBInsExpDt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBInsStDt control.
    '''</summary>
    Protected WithEvents VLBInsStDt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBLoanAcctNo control.
    '''</summary>
    Protected WithEvents VLBLoanAcctNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBLoantype control.
    '''</summary>
    Protected WithEvents VLBLoantype As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBPolicyID control.
    '''</summary>
    Protected WithEvents VLBPolicyID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBPolicyNo control.
    '''</summary>
    Protected WithEvents VLBPolicyNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBPolicyTypeID control.
    '''</summary>
    Protected WithEvents VLBPolicyTypeID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBPremAmount control.
    '''</summary>
    Protected WithEvents VLBPremAmount As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBPremFreq control.
    '''</summary>
    Protected WithEvents VLBPremFreq As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VLBSumAssured control.
    '''</summary>
    Protected WithEvents VLBSumAssured As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VTXTAcctID control.
    '''</summary>
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTApplnLName control.
    '''</summary>
    Protected WithEvents VTXTApplnLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTBrID control.
    '''</summary>
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTBrId_SAM_tBrMst control.
    '''</summary>
    Protected WithEvents VTXTBrId_SAM_tBrMst As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTNominReln control.
    '''</summary>
    Protected WithEvents VTXTNominReln As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTXTPrdID control.
    '''</summary>
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBAcctLName control.
    '''</summary>
    Protected WithEvents VVLBAcctLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBAgentID control.
    '''</summary>
    Protected WithEvents VVLBAgentID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBCusID control.
    '''</summary>
    Protected WithEvents VVLBCusID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBDurationYrs control.
    '''</summary>
    Protected WithEvents VVLBDurationYrs As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBInsExpDt control.
    '''</summary>
    Protected WithEvents VVLBInsExpDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBInsStDt control.
    '''</summary>
    Protected WithEvents VVLBInsStDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBPolicyID control.
    '''</summary>
    Protected WithEvents VVLBPolicyID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBPolicyTypeID control.
    '''</summary>
    Protected WithEvents VVLBPolicyTypeID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBPremAmount control.
    '''</summary>
    Protected WithEvents VVLBPremAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VVLBPremFreq control.
    '''</summary>
    Protected WithEvents VVLBPremFreq As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPGCaption control.
    '''</summary>
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTGN_AccountDetails control.
    '''</summary>
    Protected WithEvents LTXTGN_AccountDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTGN_PolicyDetails control.
    '''</summary>
    Protected WithEvents LTXTGN_PolicyDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTGN_LoanDetails control.
    '''</summary>
    Protected WithEvents LTXTGN_LoanDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTGN_NomineeDetails control.
    '''</summary>
    Protected WithEvents LTXTGN_NomineeDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnHidden control.
    '''</summary>
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''divDet control.
    '''</summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divKeyF control.
    '''</summary>
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    'This placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As Object

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is read once, when the page object is built, by asking FnGetDelimiter for the
    ''' "GetIt" entry. It holds for the rest of that request, and a change to it shows up only on a
    ''' later request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    ''' <summary>
    ''' This is Nothing until set during the request, so code that reads it must allow for Nothing.
    ''' </summary>
    Private strlang As String
    ''' <summary>
    ''' dsXML starts as an empty DataSet, not Nothing, so code can add tables to it without building
    ''' it first.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' This starts as an ERRMSG element with no content. Error text is meant to go inside that
    ''' element, not replace the string, so the tags must stay in place.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overrides are not allowed unless something sets this to True during the request. Because the
    ''' page is rebuilt each request, the value never carries over to the next postback.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' This is Nothing until assigned, unlike StrErrMsg, which starts with a value. Code that
    ''' checks it should allow for Nothing as well as an empty string.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Both strings are Nothing until assigned. Only the last name in a multi-name Dim carries the
    ''' As clause in older VB, but here both are declared As String.
    ''' </summary>
    Dim StrXmlCaption, StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, dsFlds starts as Nothing. It must be assigned before any member is read, or
    ''' the call throws a NullReferenceException.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' The audit trail object is created for each request, next to the other helpers above and
    ''' below it.
    ''' </summary>
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' The array starts as Nothing with no elements. It must be sized with ReDim before any element
    ''' is indexed.
    ''' </summary>
    Private ColnEntVar() As Collection
    ''' <summary>
    ''' This is Nothing until set. HdnScrType is a separate hidden field on the form, and this
    ''' variable does not track it by itself.
    ''' </summary>
    Private StrScrType As String
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' This defaults to False, so the page counts as a top-level page until set otherwise within
    ''' the request.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim objOMan As New OM_INSInstanceEnt
    Dim objEncoder As New FRW.TTDeveloper.Encoder
    ''' <summary>
    ''' This defaults to False and, like the other flags, resets on every request.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' This matches the file name of this page. Renaming the .aspx file means changing this string
    ''' as well.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_INS_InstanceEnt_View.aspx"
    ''' <summary>
    ''' The file name of the Add page is kept here as a literal. Renaming that page means changing
    ''' this string too.
    ''' </summary>
    Dim StrAddPageName As String = "UL_INS_InstanceEnt_Add.aspx"

    ''' <summary>
    ''' The body is empty, but creating the page still runs every field initializer above after the
    ''' base Page constructor. Any failure in one of those calls, such as FnGetDelimiter or one of
    ''' the New objects, surfaces here, before any page event runs.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
