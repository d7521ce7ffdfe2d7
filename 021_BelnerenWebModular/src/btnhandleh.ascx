<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.btnhandleh" %>
<%-- 表頭單筆的工具列:新增、存檔、刪除(確認/取消)、回列表 --%>
<div class="toolbar">
    <input type="button" id="btninsert" value="新增" onclick="location.href=location.pathname + '?npg=newload&amp;gid=' + BelnerenCommon.query('gid');" />
    <asp:ImageButton ID="btnupdate" runat="server" ImageUrl="images/sub2/but-Save.gif" AlternateText="存檔" OnClientClick="return BelnerenCommon.press(this, 'upd');" />
    <asp:ImageButton ID="btndelete" runat="server" ImageUrl="images/sub2/but-Del.gif" AlternateText="刪除" OnClientClick="return BelnerenCommon.press(this, 'del');" />
    <input type="button" id="btngrid" value="列表" onclick="showtable('headgrid');" />
    <asp:Panel ID="Panelmsg" runat="server" Visible="false" CssClass="msg">
        <asp:Label ID="msg1" runat="server" />
        <asp:ImageButton ID="btnyes" runat="server" ImageUrl="images/sub2/but-Del-e.gif" AlternateText="是" OnClientClick="return BelnerenCommon.press(this, 'yes');" />
        <asp:ImageButton ID="btnno" runat="server" ImageUrl="images/sub2/but-Return.gif" AlternateText="否" OnClientClick="return BelnerenCommon.press(this, 'no');" />
    </asp:Panel>
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <input type="hidden" id="PageStatus" runat="server" />
</div>
