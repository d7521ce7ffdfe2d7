<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.btnbg" %>
<%-- 表身列表的工具列:新增、查詢、刪除勾選的列(delRecord) --%>
<div class="toolbar">
    <input type="button" id="btninsert" value="新增" onclick="showtable('bodyform');" />
    <asp:ImageButton ID="btnquery" runat="server" ImageUrl="images/sub2/but-Query.gif" AlternateText="查詢" OnClientClick="return BelnerenCommon.press(this, 'qry');" />
    <input type="button" id="btndel" value="刪除" onclick="if (confirm('刪除?')) BelnerenCommon.press(document.getElementById('<%= btnyes.ClientID %>'), 'yes', true);" />
    <asp:ImageButton ID="btnyes" runat="server" ImageUrl="images/sub2/but-Del.gif" AlternateText="確認刪除" style="display:none" />
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <asp:Label ID="msg" runat="server" CssClass="msg" />
</div>
