<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UL_FAS_subLdgr_Rpt" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<!DOCTYPE html>
<html>
<head>
    <title>Sub Ledger Report</title>
    <link rel="stylesheet" href="/Scripts/TTStyle.css" />
    <script type="text/javascript" src="/Scripts/TTClient.js"></script>
</head>
<body>
<form id="Form1" method="post" runat="server">
    <table class="header">
        <tr><td colspan="2"><asp:Label id="LBLCmpName" runat="server" CssClass="company" /></td><td id="tdPrdDesc" runat="server"></td></tr>
        <tr><td id="tdBankName" runat="server"></td><td>Business Date: </td><td id="tdBusDt" runat="server"></td></tr>
        <tr><td id="tdMenuPath" runat="server" colspan="3"></td></tr>
    </table>
    <div class="nav">
        <input type="submit" id="BtnParent" runat="server" value="Parent" />
        <input type="submit" id="BtnClose" runat="server" value="Close" />
        <input type="button" id="BtnLogout" runat="server" value="Logout" onclick="FnLinkUp('/UI_Logout.aspx')" />
        <input type="text" id="txtGetIt" runat="server" />
        <input type="submit" id="btnGetIt" runat="server" value="GetIt" />
        <input type="button" id="btnChildMnu" runat="server" class="hidden" />
        <input type="button" id="BtnHome" runat="server" class="hidden" />
        <input type="button" id="BtnExit" runat="server" class="hidden" />
        <input type="button" id="BtnHelp" runat="server" class="hidden" />
    </div>
    <h3><asp:Label id="LTXTPGCaption" runat="server" /></h3>
    <div id="divKeyF" runat="server" class="toolbar"></div>
    <table class="fields">
        <tr><td><asp:Label id="LTXTBrID" runat="server" /></td>
            <td><TT:TTtext id="TXTBrID" runat="server" /><input type="button" id="TTFTXTBrID" runat="server" class="hidden" /> <asp:Label id="VTXTBrID" runat="server" /></td></tr>
        <tr><td><asp:Label id="LCBOFromMonth" runat="server" /></td>
            <td><asp:DropDownList id="CBOFromMonth" runat="server" /> <asp:Label id="VCBOFromMonth" runat="server" /></td></tr>
        <tr><td><asp:Label id="LTXTFromYear" runat="server" /></td>
            <td><TT:TTtext id="TXTFromYear" runat="server" MaxLength="4" /> <asp:Label id="VTXTFromYear" runat="server" /></td></tr>
        <tr><td><asp:Label id="LCBOToMonth" runat="server" /></td>
            <td><asp:DropDownList id="CBOToMonth" runat="server" /> <asp:Label id="VCBOToMonth" runat="server" /></td></tr>
        <tr><td><asp:Label id="LTXTToYear" runat="server" /></td>
            <td><TT:TTtext id="TXTToYear" runat="server" MaxLength="4" /> <asp:Label id="VTXTToYear" runat="server" /></td></tr>
        <tr><td><asp:Label id="LTXTFromHeadCode" runat="server" /></td>
            <td><TT:TTtext id="TXTFromHeadCode" runat="server" /><input type="button" id="TTFTXTFromHeadCode" runat="server" class="hidden" /> <asp:Label id="VTXTFromHeadCode" runat="server" /></td></tr>
        <tr><td><asp:Label id="LTXTToHeadCode" runat="server" /></td>
            <td><TT:TTtext id="TXTToHeadCode" runat="server" /><input type="button" id="TTFTXTToHeadCode" runat="server" class="hidden" /> <asp:Label id="VTXTToHeadCode" runat="server" /></td></tr>
    </table>
    <div id="divMsg" class="msg"></div>
    <table class="status">
        <tr><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td>
            <td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td>
            <td id="sbRecModifiedStatus" runat="server"></td><td><asp:Label id="sbProcess" runat="server" /></td></tr>
    </table>
    <asp:Label id="msgvalue" runat="server" />
    <asp:Xml id="Xml1" runat="server" /><asp:Xml id="Xml2" runat="server" />
    <input type="hidden" id="HDNCommon" runat="server" /><input type="hidden" id="HdnPageQryStrVal" runat="server" />
    <input type="hidden" id="HdnScrType" runat="server" /><input type="hidden" id="HdnErrMsgvalue" runat="server" />
    <input type="hidden" id="ToolTxt" runat="server" /><input type="hidden" id="PrevToolTxt" runat="server" />
    <input type="hidden" id="HdnErrMsgTxt" runat="server" /><input type="hidden" id="HdnMenuID" runat="server" />
    <input type="hidden" id="HdnScreenID" runat="server" /><input type="hidden" id="Hdnxml" runat="server" />
    <input type="hidden" id="hdndt" runat="server" /><input type="hidden" id="HdnStrTag" runat="server" />
    <input type="hidden" id="HDN_HDU_PK_ID" runat="server" /><input type="hidden" id="HDN_URL" runat="server" />
    <input type="hidden" id="HDNOprBrID" runat="server" />
    <input type="submit" id="btnHdnErrMsg" runat="server" class="hidden" />
    <input type="submit" id="btnToolHidden" runat="server" class="hidden" />
    <input type="submit" id="btnHidden" runat="server" class="hidden" />
</form>
</body>
</html>
