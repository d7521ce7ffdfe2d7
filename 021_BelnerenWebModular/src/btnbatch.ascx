<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.btnbatch" %>
<%-- 批次作業的工具列:查詢、執行 --%>
<div class="toolbar">
    <asp:Label ID="pgname" runat="server" CssClass="pgname" />
    <asp:ImageButton ID="btnquery" runat="server" ImageUrl="images/sub2/but-Query.gif" AlternateText="查詢" OnClientClick="return BelnerenCommon.press(this, 'qry');" />
    <asp:ImageButton ID="btnexecute" runat="server" ImageUrl="images/sub2/but-Execute-e.gif" AlternateText="執行" OnClientClick="return BelnerenCommon.press(this, 'run');" />
    <input type="button" id="btnhelp" value="說明" onclick="window.open('../help/');" />
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <asp:Label ID="msg" runat="server" CssClass="msg" />
</div>
