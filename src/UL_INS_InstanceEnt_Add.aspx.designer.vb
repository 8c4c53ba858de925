Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    '''<summary>
    '''HDNNomRead control.
    '''</summary>
    Protected WithEvents HDNNomRead As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''LADDADDRESS control.
    '''</summary>
    Protected WithEvents LADDADDRESS As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LADDNomineeAdd control.
    '''</summary>
    Protected WithEvents LADDNomineeAdd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LBLAcctLName control.
    '''</summary>
    Protected WithEvents LBLAcctLName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LBLInsExpDt control.
    '''</summary>
    Protected WithEvents LBLInsExpDt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LCBOPremFreq control.
    '''</summary>
    Protected WithEvents LCBOPremFreq As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LCBOTitle control.
    '''</summary>
    Protected WithEvents LCBOTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LCHKIfExist control.
    '''</summary>
    Protected WithEvents LCHKIfExist As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LCHKRepAgent control.
    '''</summary>
    Protected WithEvents LCHKRepAgent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LLBLAcctLName control.
    '''</summary>
    Protected WithEvents LLBLAcctLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LLBLInsExpDt control.
    '''</summary>
    Protected WithEvents LLBLInsExpDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LMULAccountDet control.
    '''</summary>
    Protected WithEvents LMULAccountDet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTDInsStDt_TEXT control.
    '''</summary>
    Protected WithEvents LTTDInsStDt_TEXT As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTNDurationYrs control.
    '''</summary>
    Protected WithEvents LTTNDurationYrs As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTNPremAmount control.
    '''</summary>
    Protected WithEvents LTTNPremAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTNSumAssured control.
    '''</summary>
    Protected WithEvents LTTNSumAssured As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTAcctID control.
    '''</summary>
    Protected WithEvents LTXTAcctID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTAgentID control.
    '''</summary>
    Protected WithEvents LTXTAgentID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTApplnLName control.
    '''</summary>
    Protected WithEvents LTXTApplnLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTAreaCd control.
    '''</summary>
    Protected WithEvents LTXTAreaCd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTBrID control.
    '''</summary>
    Protected WithEvents LTXTBrID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTBrId_SAM_tBrMst control.
    '''</summary>
    Protected WithEvents LTXTBrId_SAM_tBrMst As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTCusBrID control.
    '''</summary>
    Protected WithEvents LTXTCusBrID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTCusID control.
    '''</summary>
    Protected WithEvents LTXTCusID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTDDCID control.
    '''</summary>
    Protected WithEvents LTXTDDCID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTInitial control.
    '''</summary>
    Protected WithEvents LTXTInitial As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTLoanAcctNo control.
    '''</summary>
    Protected WithEvents LTXTLoanAcctNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTLoantype control.
    '''</summary>
    Protected WithEvents LTXTLoantype As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTNominID control.
    '''</summary>
    Protected WithEvents LTXTNominID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTNominReln control.
    '''</summary>
    Protected WithEvents LTXTNominReln As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPolicyID control.
    '''</summary>
    Protected WithEvents LTXTPolicyID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPolicyNo control.
    '''</summary>
    Protected WithEvents LTXTPolicyNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPolicyTypeID control.
    '''</summary>
    Protected WithEvents LTXTPolicyTypeID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPrdID control.
    '''</summary>
    Protected WithEvents LTXTPrdID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MULAccountDet control.
    '''</summary>
    Protected WithEvents MULAccountDet As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TTDInsStDt control.
    '''</summary>
    Protected WithEvents TTDInsStDt As Global.TTDateWeb.TTControl.TTDateWeb

    '''<summary>
    '''TTFTXTAcctID control.
    '''</summary>
    Protected WithEvents TTFTXTAcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTAgentID control.
    '''</summary>
    Protected WithEvents TTFTXTAgentID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTBrID control.
    '''</summary>
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTBrId_SAM_tBrMst control.
    '''</summary>
    Protected WithEvents TTFTXTBrId_SAM_tBrMst As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTCusBrID control.
    '''</summary>
    Protected WithEvents TTFTXTCusBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTCusID control.
    '''</summary>
    Protected WithEvents TTFTXTCusID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTDDCID control.
    '''</summary>
    Protected WithEvents TTFTXTDDCID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTNominID control.
    '''</summary>
    Protected WithEvents TTFTXTNominID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTNominReln control.
    '''</summary>
    Protected WithEvents TTFTXTNominReln As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTPolicyID control.
    '''</summary>
    Protected WithEvents TTFTXTPolicyID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTPrdID control.
    '''</summary>
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTNDurationYrs control.
    '''</summary>
    Protected WithEvents TTNDurationYrs As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TTNPremAmount control.
    '''</summary>
    Protected WithEvents TTNPremAmount As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TTNSumAssured control.
    '''</summary>
    Protected WithEvents TTNSumAssured As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTAcctID control.
    '''</summary>
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTAgentID control.
    '''</summary>
    Protected WithEvents TXTAgentID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTApplnLName control.
    '''</summary>
    Protected WithEvents TXTApplnLName As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTAreaCd control.
    '''</summary>
    Protected WithEvents TXTAreaCd As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTBrID control.
    '''</summary>
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTBrId_SAM_tBrMst control.
    '''</summary>
    Protected WithEvents TXTBrId_SAM_tBrMst As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTCusBrID control.
    '''</summary>
    Protected WithEvents TXTCusBrID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTCusID control.
    '''</summary>
    Protected WithEvents TXTCusID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTDDCID control.
    '''</summary>
    Protected WithEvents TXTDDCID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTInitial control.
    '''</summary>
    Protected WithEvents TXTInitial As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTLoanAcctNo control.
    '''</summary>
    Protected WithEvents TXTLoanAcctNo As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTLoantype control.
    '''</summary>
    Protected WithEvents TXTLoantype As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTNominID control.
    '''</summary>
    Protected WithEvents TXTNominID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTNominReln control.
    '''</summary>
    Protected WithEvents TXTNominReln As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTPolicyID control.
    '''</summary>
    Protected WithEvents TXTPolicyID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTPolicyNo control.
    '''</summary>
    Protected WithEvents TXTPolicyNo As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTPolicyTypeID control.
    '''</summary>
    Protected WithEvents TXTPolicyTypeID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''TXTPrdID control.
    '''</summary>
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext

    '''<summary>
    '''VADDNomineeAdd control.
    '''</summary>
    Protected WithEvents VADDNomineeAdd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VCBOPremFreq control.
    '''</summary>
    Protected WithEvents VCBOPremFreq As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VGRDNomineeDetails control.
    '''</summary>
    Protected WithEvents VGRDNomineeDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VHDNNomAdd control.
    '''</summary>
    Protected WithEvents VHDNNomAdd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VLBLAcctLName control.
    '''</summary>
    Protected WithEvents VLBLAcctLName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VLBLInsExpDt control.
    '''</summary>
    Protected WithEvents VLBLInsExpDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''VTTDInsStDt_TEXT control.
    '''</summary>
    Protected WithEvents VTTDInsStDt_TEXT As Global.System.Web.UI.WebControls.Label
End Class
