<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Sta.btncuber" %>
<%-- 統計分析的工具列:查詢、說明(程式的說明) --%>
<div class="toolbar">
    <asp:Label ID="pgname" runat="server" CssClass="pgname" />
    <asp:ImageButton ID="btnquery" runat="server" ImageUrl="../common/images/sub2/but-Query.gif" AlternateText="查詢" OnClientClick="return BelnerenCommon.press(this, 'qry');" />
    <input type="button" id="btnhelp" value="說明" onclick="window.open('../help/help.aspx?pid=<%= ProjectId %>&amp;pgid=<%= ProgID %>');" />
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <asp:Label ID="msg1" runat="server" CssClass="msg" />
    <asp:Table ID="InputTable" runat="server" CssClass="form" />
</div>
