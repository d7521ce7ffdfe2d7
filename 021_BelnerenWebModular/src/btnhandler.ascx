<%@ Control Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.btnhandler" %>
<%@ Register TagPrefix="iw" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<%-- 報表的工具列:查詢、列印(印表機、格式)、存檔、翻頁 --%>
<div class="toolbar">
    <asp:Label ID="pgname" runat="server" CssClass="pgname" />
    <asp:ImageButton ID="btnquery" runat="server" ImageUrl="images/sub2/but-Query.gif" AlternateText="查詢" OnClientClick="return BelnerenCommon.press(this, 'qry');" />
    <asp:ImageButton ID="btnprt" runat="server" ImageUrl="images/sub2/but-Print-e.gif" AlternateText="列印" OnClientClick="return BelnerenCommon.press(this, 'print');" />
    <asp:ImageButton ID="btnsave" runat="server" ImageUrl="images/sub2/but-Export-e.gif" AlternateText="存檔" OnClientClick="return BelnerenCommon.press(this, 'save');" />
    <iw:iDropDownList ID="chooseprinter" runat="server" />
    <iw:iRadioButtonList ID="formate" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow" />
    <asp:ImageButton ID="btnFirstPage" runat="server" ImageUrl="images/sub2/but-First.gif" AlternateText="|&lt;" OnClientClick="return BelnerenCommon.press(this, 'firstpage');" />
    <asp:ImageButton ID="btnPrevPage" runat="server" ImageUrl="images/sub2/but-Pre-e.gif" AlternateText="&lt;" OnClientClick="return BelnerenCommon.press(this, 'previouspage');" />
    <asp:ImageButton ID="btnNextPage" runat="server" ImageUrl="images/sub2/but-Next-d.gif" AlternateText="&gt;" OnClientClick="return BelnerenCommon.press(this, 'nextpage');" />
    <asp:ImageButton ID="btnLastPage" runat="server" ImageUrl="images/sub2/but-First-e.gif" AlternateText="&gt;|" OnClientClick="return BelnerenCommon.press(this, 'lastpage');" />
    <input type="button" id="btnhelp" value="說明" onclick="window.open('../help/');" />
    <asp:TextBox ID="buttonclick" runat="server" style="display:none" CssClass="buttonclick" />
    <asp:Label ID="msg1" runat="server" CssClass="msg" />
    <asp:Table ID="InputTable" runat="server" CssClass="form" />
</div>
