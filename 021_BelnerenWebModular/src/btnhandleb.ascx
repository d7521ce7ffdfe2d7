<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.btnhandleb" %>
<%-- 表身單筆(bodyform)的工具列:新增、存檔、刪除(確認後btnyes)、回列表 --%>
<div class="toolbar">
    <input type="button" id="btninsert" value="新增" onclick="location.href='bodyform.aspx?npg=newload&amp;' + location.search.substring(1).replace(/(^|&amp;)npg=[^&amp;]*/, '');" />
    <asp:ImageButton ID="btnupdate" runat="server" ImageUrl="images/sub2/but-Save.gif" AlternateText="存檔" OnClientClick="return BelnerenCommon.press(this, 'upd');" />
    <input type="button" id="btndel" value="刪除" onclick="if (confirm('刪除?')) BelnerenCommon.press(document.getElementById('<%= btnyes.ClientID %>'), 'yes', true);" />
    <asp:ImageButton ID="btnyes" runat="server" ImageUrl="images/sub2/but-Del.gif" AlternateText="確認刪除" style="display:none" />
    <input type="button" id="btngrid" value="列表" onclick="showtable('bodygrid');" />
    <asp:TextBox ID="pgname" runat="server" ReadOnly="true" CssClass="pgname" />
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <asp:Label ID="msg1" runat="server" CssClass="msg" />
</div>
