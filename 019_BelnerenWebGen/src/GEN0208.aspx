<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0208.aspx.vb" Inherits="Belneren.Web.Gen.GEN0208" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>多語系</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        function getActiveGrid() { return { AddNewRow: iEditGridView_AddNewRow }; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="Pid1" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
                <td align="right"><belneren:iLiteral ID="ILiteral3" runat="server" Text="作業：" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td>
                <td><asp:Button ID="generateBtn" runat="server" Text="產生語系鍵" /></td>
            </tr>
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="查詢流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" DataTextField="name" DataValueField="pid" /></td>
                <td align="right">語系鍵：</td>
                <td><belneren:iTextBox ID="LikeKey" runat="server" /></td>
                <td><belneren:iDropDownList ID="SelectType" runat="server" /> <belneren:iTextBox ID="LikeValue" runat="server" />
                    <asp:Button ID="QueryBtn" runat="server" Text="查詢" /> <asp:Button ID="Button3" runat="server" Text="明細" /></td>
            </tr>
        </table>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iHyperLink ID="DownLoadHp" runat="server" Visible="false" /></ContentTemplate></asp:UpdatePanel>
        <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
            <belneren:iTextBox ID="lgkey" runat="server" />
            <belneren:iDropDownList ID="pid_g" runat="server" DataTextField="name" DataValueField="pid" />
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional">
            <ContentTemplate>
            <belneren:iEditGridView ID="GridView1" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <belneren:iBoundField DataValueField="pid" HeaderText="pid" ControlID="pid_g" ControlType="DropDownList" />
                    <belneren:iBoundField DataValueField="lgkey" HeaderText="lgkey" ControlID="lgkey" ControlType="TextBox" isPrimaryKey="true" />
                </Columns>
            </belneren:iEditGridView>
            </ContentTemplate>
        </asp:UpdatePanel>
        <belneren:iGridView ID="IGridView1" runat="server" AutoGenerateColumns="true" />
        <belneren:iGridView ID="IGridView2" runat="server" Visible="false" />
        <div style="display:none">
            <asp:Button ID="Button1" runat="server" /> <asp:Button ID="LogOutBtn" runat="server" /> <asp:Button ID="btnCase" runat="server" /> <asp:Button ID="btnInsertLG" runat="server" />
        </div>
    </form>
</body>
</html>
