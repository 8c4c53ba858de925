<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UL_INS_CommsnDetls_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="wg" Namespace="WELNONO" Assembly="WELNONO" %>
<!DOCTYPE html>
<html>
<head>
    <title>Insurance Commission</title>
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
            <tr><td><asp:Label ID="LTXTAcctID" runat="server" /></td><td><tt:TTtext ID="TXTAcctID" runat="server" AutoPostBack="true" /> <input type="button" id="TTFTXTAcctID" runat="server" value="F" /> <asp:TextBox ID="DTXTAcctID" runat="server" ReadOnly="true" TabIndex="-1" CssClass="descr" /> <asp:Label ID="VTXTAcctID" runat="server" /></td></tr>
        </table></div>
        <div id="divDet" runat="server"><table>
            <tr><td><asp:Label ID="LTTDBusnsDt_TEXT" runat="server" /></td><td><td:TTDateWeb ID="TTDBusnsDt" runat="server" /> <asp:Label ID="VTTDBusnsDt_TEXT" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LLBLPolicyNo" runat="server" /></td><td><asp:TextBox ID="LBLPolicyNo" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LLBLPolicyDescr" runat="server" /></td><td><asp:TextBox ID="LBLPolicyDescr" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LLBLSumAssured" runat="server" /></td><td><asp:TextBox ID="LBLSumAssured" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LLBLPremAmount" runat="server" /></td><td><asp:TextBox ID="LBLPremAmount" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LLBLPremFreq" runat="server" /></td><td><asp:TextBox ID="LBLPremFreq" runat="server" ReadOnly="true" TabIndex="-1" /> </td></tr>
            <tr><td><asp:Label ID="LTTDLstPremDt_TEXT" runat="server" /></td><td><td:TTDateWeb ID="TTDLstPremDt" runat="server" /> <asp:Label ID="VTTDLstPremDt_TEXT" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTTNLstPremAmt" runat="server" /></td><td><tt:TTtext ID="TTNLstPremAmt" runat="server" /> <asp:Label ID="VTTNLstPremAmt" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTInsCmpID" runat="server" /></td><td><tt:TTtext ID="TXTInsCmpID" runat="server" /> <input type="button" id="TTFTXTInsCmpID" runat="server" value="F" /> <asp:TextBox ID="DTXTInsCmpID" runat="server" ReadOnly="true" TabIndex="-1" CssClass="descr" /> <asp:Label ID="VTXTInsCmpID" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTTNCommAmt" runat="server" /></td><td><tt:TTtext ID="TTNCommAmt" runat="server" /> <asp:Label ID="VTTNCommAmt" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTXTChqNo" runat="server" /></td><td><tt:TTtext ID="TXTChqNo" runat="server" /> <asp:Label ID="VTXTChqNo" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTTDChqDt_TEXT" runat="server" /></td><td><td:TTDateWeb ID="TTDChqDt" runat="server" /> <asp:Label ID="VTTDChqDt_TEXT" runat="server" /></td></tr>
            <tr><td></td><td><wg:Grid ID="GRDGrdCommsn" runat="server" Fields="TTNCommAmt,TXTChqNo,TTDChqDt" /> <input type="button" id="btnAddToGRDGrdCommsn" runat="server" value="Add" onclick="WGrid.AddRow('GRDGrdCommsn')" /> <asp:Label ID="VGRDGrdCommsn" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LCHKDisbToBr" runat="server" /></td><td><asp:CheckBox ID="CHKDisbToBr" runat="server" /> <asp:Label ID="VCHKDisbToBr" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LTTDDisbDt_TEXT" runat="server" /></td><td><td:TTDateWeb ID="TTDDisbDt" runat="server" /> <asp:Label ID="VTTDDisbDt_TEXT" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LMULRemarks" runat="server" /></td><td><asp:TextBox ID="MULRemarks" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /> </td></tr>
        </table></div>
        <table border="1" width="100%"><tr><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td></tr></table>
        <div style="display:none">
            <input type="button" id="btnChildMnu" runat="server" value="btnChildMnu" style="display:none" />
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
            <input type="hidden" id="HDNBusnsDate" runat="server" />
            <input type="hidden" id="HDNNewOprBDate" runat="server" />
            <input type="hidden" id="HDNOprBrID" runat="server" />
            <input type="button" id="btnHidden" runat="server" value="btnHidden" style="display:none" />
        </div>
    </form>
</body>
</html>
