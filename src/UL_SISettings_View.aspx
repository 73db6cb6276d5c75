<%@ Page Language="VB" AutoEventWireup="false" Inherits="WELNONO.UL_SISettings_View" %>
<%@ Register TagPrefix="FRW" Namespace="WELNONOFRW.FRW" Assembly="WELNONOFRW" %>
<%@ Register TagPrefix="TT" Namespace="TTtext.FRW" Assembly="WELNONOFRW" %>
<%@ Register TagPrefix="TTD" Namespace="TTDateWeb.TTControl" Assembly="WELNONOFRW" %>
<!DOCTYPE html>
<html>
<head>
  <title>Standing Instruction Settings</title>
  <link rel="stylesheet" href="/Includes/WELNONOFRW.css" />
  <script type="text/javascript" src="/Includes/WELNONOFRW.js"></script>
</head>
<body>
  <form id="Form1" runat="server">
    <table class="hdr">
      <tr><td colspan="2"><asp:Label ID="LBLCmpName" runat="server" CssClass="cmp" /></td><td id="tdPrdDesc" runat="server"></td></tr>
      <tr><td id="tdBankName" runat="server"></td><td id="tdMenuPath" runat="server"></td><td id="tdBusDt" runat="server"></td></tr>
    </table>
    <div class="bar">
      <span id="divToolbar"></span>
      <input type="text" id="txtGetIt" runat="server" />
      <input type="button" id="btnGetIt" runat="server" value="GetIt" />
      <input type="button" id="BtnParent" runat="server" value="Parent" />
      <input type="button" id="BtnClose" runat="server" value="Close" />
      <input type="button" id="BtnHome" runat="server" value="Home" onclick="FnLinkUp('/UI_login.aspx')" />
      <input type="button" id="BtnLogout" runat="server" value="Logout" onclick="FnLinkUp('/UI_login.aspx?SignOut=Y')" />
      <input type="button" id="BtnExit" runat="server" value="Exit" style="display:none" />
      <input type="button" id="BtnHelp" runat="server" value="Help" style="display:none" />
      <input type="button" id="btnChildMnu" runat="server" value="Menu" style="display:none" />
      <asp:Xml ID="Xml1" runat="server" Visible="false" /><asp:Xml ID="Xml2" runat="server" Visible="false" />
    </div>
    <h3><asp:Label ID="LTXTPGCaption" runat="server" /></h3>
    <div id="divKeyF" runat="server">
    <table class="flds">
      <tr><td><asp:Label ID="LTXTOprBrID" runat="server" /></td><td><TT:TTtext ID="TXTOprBrID" runat="server" onchange="FnFieldEvent()" /><input type="button" id="TTFTXTOprBrID" runat="server" class="find" value="..." /><asp:Label ID="VTXTOprBrID" runat="server" /></td><td><asp:TextBox ID="DTXTOprBrID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><td><asp:Label ID="LTXTSIID" runat="server" /></td><td><TT:TTtext ID="TXTSIID" runat="server" /><input type="button" id="TTFTXTSIID" runat="server" class="find" value="..." /><asp:Label ID="VTXTSIID" runat="server" /></td><td><asp:TextBox ID="DTXTSIID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
    </table>
    </div>
    <div id="divDet" runat="server">
    <table class="flds">
      <tr><td><asp:Label ID="LVLBCyID" runat="server" /></td><td><asp:TextBox ID="VLBCyID" runat="server" /><asp:Label ID="VVLBCyID" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LMULSIDescr" runat="server" /></td><td><asp:TextBox ID="MULSIDescr" runat="server" TextMode="MultiLine" Rows="2" /></td><td></td></tr>
      <tr><td><asp:Label ID="LCHKInActive" runat="server" /></td><td><asp:CheckBox ID="CHKInActive" runat="server" /></td><td></td></tr>
      <tr><th colspan="3"><asp:Label ID="LTXTGN_DebitDetails" runat="server" /></th></tr>
      <tr><td><asp:Label ID="LVLBDr_OprtnID" runat="server" /></td><td><asp:TextBox ID="VLBDr_OprtnID" runat="server" onchange="FnFieldEvent()" /><asp:Label ID="VVLBDr_OprtnID" runat="server" /></td><td><asp:TextBox ID="DVLBDr_OprtnID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><td><asp:Label ID="LVLBDr_AcctID" runat="server" /></td><td><asp:TextBox ID="VLBDr_AcctID" runat="server" onchange="FnFieldEvent()" /><asp:Label ID="VVLBDr_AcctID" runat="server" /></td><td><asp:TextBox ID="DVLBDr_AcctID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><th colspan="3"><asp:Label ID="LTXTGN_CreditDetails" runat="server" /></th></tr>
      <tr><td><asp:Label ID="LVLBSeqNo" runat="server" /></td><td><asp:TextBox ID="VLBSeqNo" runat="server" /><asp:Label ID="VVLBSeqNo" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBCr_BrID" runat="server" /></td><td><asp:TextBox ID="VLBCr_BrID" runat="server" onchange="FnFieldEvent()" /><asp:Label ID="VVLBCr_BrID" runat="server" /></td><td><asp:TextBox ID="DVLBCr_BrID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><td><asp:Label ID="LVLBCr_OprtnID" runat="server" /></td><td><asp:TextBox ID="VLBCr_OprtnID" runat="server" onchange="FnFieldEvent()" /><asp:Label ID="VVLBCr_OprtnID" runat="server" /></td><td><asp:TextBox ID="DVLBCr_OprtnID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><td><asp:Label ID="LVLBCr_AcctID" runat="server" /></td><td><asp:TextBox ID="VLBCr_AcctID" runat="server" onchange="FnFieldEvent()" /><asp:Label ID="VVLBCr_AcctID" runat="server" /></td><td><asp:TextBox ID="DVLBCr_AcctID" runat="server" ReadOnly="true" CssClass="descr" /></td></tr>
      <tr><td><asp:Label ID="LVLBCr_Amt" runat="server" /></td><td><asp:TextBox ID="VLBCr_Amt" runat="server" /><asp:Label ID="VVLBCr_Amt" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBStartDt" runat="server" /></td><td><asp:TextBox ID="VLBStartDt" runat="server" /><asp:Label ID="VVLBStartDt" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBEndDt" runat="server" /></td><td><asp:TextBox ID="VLBEndDt" runat="server" /><asp:Label ID="VVLBEndDt" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBLstExecDt" runat="server" /></td><td><asp:TextBox ID="VLBLstExecDt" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBNxtExecDt" runat="server" /></td><td><asp:TextBox ID="VLBNxtExecDt" runat="server" /></td><td></td></tr>
      <tr><th colspan="3"><asp:Label ID="LTXTGN_FailureProcess" runat="server" /></th></tr>
      <tr><td><asp:Label ID="LCHKFreeze" runat="server" /></td><td><asp:CheckBox ID="CHKFreeze" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBFreezeUpto" runat="server" /></td><td><asp:TextBox ID="VLBFreezeUpto" runat="server" /><asp:Label ID="VVLBFreezeUpto" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LCHKCarryForward" runat="server" /></td><td><asp:CheckBox ID="CHKCarryForward" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LVLBMaxTimes" runat="server" /></td><td><asp:TextBox ID="VLBMaxTimes" runat="server" /><asp:Label ID="VVLBMaxTimes" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LCHKResetFailure" runat="server" /></td><td><asp:CheckBox ID="CHKResetFailure" runat="server" /><asp:Label ID="VCHKResetFailure" runat="server" /></td><td></td></tr>
      <tr><td><asp:Label ID="LBTNFrequency" runat="server" /></td><td><select id="selFreqKind" onchange="FnSetFreqDet()"><option value=""></option><option value="D">Days</option><option value="W">Weeks</option><option value="M">Months</option><option value="Y">Years</option></select><input type="text" id="txtFreqEvery" size="3" value="1" onchange="FnSetFreqDet()" /><input type="button" id="BTNFrequency" runat="server" value="Frequency" /><span id="spnFrequency"></span></td><td></td></tr>
    </table>
    <input type="button" id="btnAddToGRDCRDTDET" runat="server" value="Add to grid" onclick="FnGridAdd('GRDCRDTDET')" /><asp:Label ID="VGRDCRDTDET" runat="server" />
    <FRW:Grid ID="GRDCRDTDET" runat="server" TotColumn="Cr_Amt" Columns="SeqNo:VLBSeqNo,Cr_BrID:VLBCr_BrID,Cr_OprtnID:VLBCr_OprtnID,Cr_AcctID:VLBCr_AcctID,Cr_Amt:VLBCr_Amt,StartDt:VLBStartDt,EndDt:VLBEndDt,LstExecDt:VLBLstExecDt,NxtExecDt:VLBNxtExecDt,Freeze:CHKFreeze,FreezeUpto:VLBFreezeUpto,CarryForward:CHKCarryForward,MaxTimes:VLBMaxTimes,ResetFailure:CHKResetFailure" />
    </div>
    <table class="status">
      <tr><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td><asp:Label ID="sbProcess" runat="server" /></td></tr>
    </table>
    <asp:Label ID="msgvalue" runat="server" />
    <div id="divMsgBox" class="msgbox" style="display:none"><div id="divMsgText"></div><div id="divMsgBtns"></div></div>
    <div style="display:none">
      <input type="hidden" id="HdnPageQryStrVal" runat="server" />
      <input type="hidden" id="HdnErrMsgvalue" runat="server" />
      <input type="hidden" id="ToolTxt" runat="server" />
      <input type="hidden" id="PrevToolTxt" runat="server" />
      <input type="hidden" id="HDNFreqDet" runat="server" />
      <input type="hidden" id="HdnScrType" runat="server" />
      <input type="hidden" id="HDNCommon" runat="server" />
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
      <input type="hidden" id="HDNBusnDt" runat="server" />
      <input type="hidden" id="HDNOpBrid" runat="server" />
      <input type="button" id="btnToolHidden" runat="server" />
      <input type="button" id="btnGHUHidden" runat="server" />
      <input type="button" id="btnHdnErrMsg" runat="server" />
      <input type="button" id="btnHidden" runat="server" />
    </div>
  </form>
</body>
</html>
