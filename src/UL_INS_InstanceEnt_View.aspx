<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UL_INS_InstanceEnt_View" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="wg" Namespace="WELNONO" Assembly="WELNONO" %>
<!DOCTYPE html>
<html>
<head>
    <title>Policy Instance View</title>
    <script type="text/javascript" src="/Scripts/WELNONO.js"></script>
    <script type="text/javascript">if (!window.showModalDialog) document.write('<script type="text/javascript" src="/Scripts/showModalDialog.js"><\/script>');</script>
</head>
<body>
    <form id="Form1" runat="server">
        <table width="100%"><tr><td><asp:Label ID="LBLCmpName" runat="server" /></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td></tr>
            <tr><td id="tdMenuPath" runat="server"></td><td>GetIt: <input type="text" id="txtGetIt" runat="server" size="12" /> <input type="button" id="btnGetIt" runat="server" value="GetIt" /> <input type="button" id="BtnParent" runat="server" value="Parent" /> <input type="button" id="BtnClose" runat="server" value="Close" /> <input type="button" id="BtnHome" runat="server" value="Home" /> <input type="button" id="BtnLogout" runat="server" value="Logout" /> <input type="button" id="BtnExit" runat="server" value="Exit" /> <input type="button" id="BtnHelp" runat="server" value="Help" /></td></tr></table>
        <h3><asp:Label ID="LTXTPGCaption" runat="server" /></h3>
        <div id="divToolBar"></div>
        <asp:Label ID="msgvalue" runat="server" /> <asp:Label ID="sbProcess" runat="server" />
        <div id="divKeyF" runat="server"><table>
            <tr><td><asp:Label ID="LTXTBrID" runat="server" /></td><td><tt:TTtext ID="TXTBrID" runat="server" /> <input type="button" id="TTFTXTBrID" runat="server" value="F" /> <asp:TextBox ID="DTXTBrID" runat="server" ReadOnly="true" TabIndex="-1" CssClass="descr" /> <asp:Label ID="VTXTBrID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTPrdID" runat="server" /></td><td><tt:TTtext ID="TXTPrdID" runat="server" /> <input type="button" id="TTFTXTPrdID" runat="server" value="F" /> <asp:TextBox ID="DTXTPrdID" runat="server" ReadOnly="true" TabIndex="-1" CssClass="descr" /> <asp:Label ID="VTXTPrdID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTAcctID" runat="server" /></td><td><tt:TTtext ID="TXTAcctID" runat="server" /> <input type="button" id="TTFTXTAcctID" runat="server" value="F" /> <asp:TextBox ID="DTXTAcctID" runat="server" ReadOnly="true" TabIndex="-1" CssClass="descr" /> <asp:Label ID="VTXTAcctID" runat="server" /></td></tr>
        </table></div>
        <div id="divDet" runat="server"><table>
            <tr><th colspan="2"><asp:Label ID="LTXTGN_AccountDetails" runat="server" /></th></tr>
            <tr><td><asp:Label ID="LVLBAcctLName" runat="server" /></td><td><asp:TextBox ID="VLBAcctLName" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBAcctLName" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBCusID" runat="server" /></td><td><asp:TextBox ID="VLBCusID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:TextBox ID="DVLBCusID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBCusID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LADDADDRESS" runat="server" /></td><td><input type="button" id="ADDADDRESS" runat="server" value="Address..." /> </td></tr>
            <tr><td><asp:Label ID="LMULAccountDet" runat="server" /></td><td><asp:TextBox ID="MULAccountDet" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /> </td></tr>
            <tr><th colspan="2"><asp:Label ID="LTXTGN_PolicyDetails" runat="server" /></th></tr>
            <tr><td><asp:Label ID="LVLBPolicyID" runat="server" /></td><td><asp:TextBox ID="VLBPolicyID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:TextBox ID="DVLBPolicyID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBPolicyID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBPolicyTypeID" runat="server" /></td><td><asp:TextBox ID="VLBPolicyTypeID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBPolicyTypeID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBPolicyNo" runat="server" /></td><td><asp:TextBox ID="VLBPolicyNo" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LVLBInsStDt" runat="server" /></td><td><asp:TextBox ID="VLBInsStDt" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBInsStDt" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBDurationYrs" runat="server" /></td><td><asp:TextBox ID="VLBDurationYrs" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBDurationYrs" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBInsExpDt" runat="server" /></td><td><asp:TextBox ID="VLBInsExpDt" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBInsExpDt" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBPremFreq" runat="server" /></td><td><asp:TextBox ID="VLBPremFreq" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBPremFreq" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBSumAssured" runat="server" /></td><td><asp:TextBox ID="VLBSumAssured" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LVLBPremAmount" runat="server" /></td><td><asp:TextBox ID="VLBPremAmount" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBPremAmount" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LCHKRepAgent" runat="server" /></td><td><asp:CheckBox ID="CHKRepAgent" runat="server" /> </td></tr>
            <tr><td><asp:Label ID="LVLBAgentID" runat="server" /></td><td><asp:TextBox ID="VLBAgentID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:TextBox ID="DVLBAgentID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:Label ID="VVLBAgentID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LVLBDDCID" runat="server" /></td><td><asp:TextBox ID="VLBDDCID" runat="server" ReadOnly="true" TabIndex="-1" /> <asp:TextBox ID="DVLBDDCID" runat="server" ReadOnly="true" TabIndex="-1" /></td></tr>
            <tr><td><asp:Label ID="LVLBAreaCd" runat="server" /></td><td><asp:TextBox ID="VLBAreaCd" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><th colspan="2"><asp:Label ID="LTXTGN_LoanDetails" runat="server" /></th></tr>
            <tr><td><asp:Label ID="LVLBLoantype" runat="server" /></td><td><asp:TextBox ID="VLBLoantype" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LVLBLoanAcctNo" runat="server" /></td><td><asp:TextBox ID="VLBLoanAcctNo" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><th colspan="2"><asp:Label ID="LTXTGN_NomineeDetails" runat="server" /></th></tr>
            <tr><td><asp:Label ID="LCHKIfExist" runat="server" /></td><td><asp:CheckBox ID="CHKIfExist" runat="server" /> </td></tr>
            <tr><td><asp:Label ID="LTXTNominID" runat="server" /></td><td><tt:TTtext ID="TXTNominID" runat="server" /> </td></tr>
            <tr><td><asp:Label ID="LTXTNominReln" runat="server" /></td><td><tt:TTtext ID="TXTNominReln" runat="server" /> <asp:Label ID="VTXTNominReln" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTTitle" runat="server" /></td><td><tt:TTtext ID="TXTTitle" runat="server" /> </td></tr>
            <tr><td><asp:Label ID="LTXTInitial" runat="server" /></td><td><tt:TTtext ID="TXTInitial" runat="server" /> </td></tr>
            <tr><td><asp:Label ID="LTXTApplnLName" runat="server" /></td><td><tt:TTtext ID="TXTApplnLName" runat="server" /> <asp:Label ID="VTXTApplnLName" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTBrId_SAM_tBrMst" runat="server" /></td><td><tt:TTtext ID="TXTBrId_SAM_tBrMst" runat="server" /> <asp:Label ID="VTXTBrId_SAM_tBrMst" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LADDNomineeAdd" runat="server" /></td><td><input type="button" id="ADDNomineeAdd" runat="server" value="Address..." /> <asp:Label ID="VADDNomineeAdd" runat="server" /></td></tr>
            <tr><td></td><td><wg:Grid ID="GRDNomineeDetails" runat="server" Fields="TXTNominID,TXTNominReln,TXTTitle,TXTInitial,TXTApplnLName,TXTBrId_SAM_tBrMst,HDNNomAdd" /> <input type="button" id="btnAddToGRDNomineeDetails" runat="server" value="Add" onclick="WGrid.AddRow('GRDNomineeDetails')" /> <asp:Label ID="VGRDNomineeDetails" runat="server" /></td></tr>
        </table></div>
        <table border="1" width="100%"><tr><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td></tr></table>
        <div style="display:none">
            <asp:Xml ID="Xml1" runat="server" Visible="false" />
            <asp:Xml ID="Xml2" runat="server" Visible="false" />
            <input type="button" id="btnGHUHidden" runat="server" value="btnGHUHidden" style="display:none" />
            <input type="hidden" id="HDNCommon" runat="server" />
            <input type="hidden" id="HdnPageQryStrVal" runat="server" />
            <input type="hidden" id="HdnScrType" runat="server" />
            <input type="hidden" id="HdnErrMsgvalue" runat="server" />
            <input type="button" id="btnHdnErrMsg" runat="server" value="btnHdnErrMsg" style="display:none" />
            <input type="button" id="btnToolHidden" runat="server" value="btnToolHidden" style="display:none" />
            <input type="hidden" id="ToolTxt" runat="server" />
            <input type="hidden" id="PrevToolTxt" runat="server" />
            <input type="hidden" id="HdnErrMsgTxt" runat="server" />
            <input type="hidden" id="HdnMenuID" runat="server" />
            <input type="hidden" id="HdnScreenID" runat="server" />
            <input type="hidden" id="Hdnxml" runat="server" />
            <input type="hidden" id="hdndt" runat="server" />
            <input type="hidden" id="HdnStrTag" runat="server" />
            <input type="hidden" id="HDN_HDU_PK_ID" runat="server" />
            <input type="hidden" id="HdnDynTlBrChange" runat="server" />
            <input type="hidden" id="HDN_URL" runat="server" />
            <input type="hidden" id="HDNDisableAll" runat="server" />
            <input type="hidden" id="hdnGrdRecStatus" runat="server" />
            <input type="hidden" id="HDNCusAdd" runat="server" />
            <input type="hidden" id="HDNHdnBusnsDt" runat="server" />
            <input type="hidden" id="HDNHdnMnuID" runat="server" />
            <input type="hidden" id="HDNHdnRead" runat="server" />
            <input type="hidden" id="HDNNomAdd" runat="server" />
            <input type="hidden" id="HDNNomRead" runat="server" />
            <input type="button" id="btnChildMnu" runat="server" value="btnChildMnu" style="display:none" />
            <asp:Label ID="VHDNNomAdd" runat="server" />
            <input type="button" id="btnHidden" runat="server" value="btnHidden" style="display:none" />
        </div>
    </form>
</body>
</html>
