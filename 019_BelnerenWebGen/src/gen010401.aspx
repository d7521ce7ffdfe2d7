<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen010401.aspx.vb" Inherits="Belneren.Web.Gen.AboutWork" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>相關作業</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 編輯一筆相關作業:記下它的作業代碼後讀入
        function editwork(pgid) {
            document.getElementById('pgidedit').value = pgid;
            document.getElementById('QueryBtn').click();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iDataGrid ID="grid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="delRecord" value="<%# Eval("pgid") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iHyperLinkColumn DataNavigateUrlField="pgid" DataNavigateUrlFormatString="javascript:editwork('{0}')" DataTextField="pgid" HeaderText="pgid" />
                <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
                <belneren:iBoundColumn DataTextField="memo" HeaderText="memo" />
            </Columns>
        </belneren:iDataGrid>
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">流程：</td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
            </tr>
            <tr>
                <td align="right">相關作業：</td>
                <td><belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" /></td>
            </tr>
            <tr>
                <td align="right">說明：</td>
                <td><belneren:iTextBox ID="memo" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /> <belneren:iShowDialog ID="ishow" runat="server" Visible="false" /></td>
            </tr>
            <tr>
                <td colspan="2">
                    <asp:Button ID="AddBtn" runat="server" /> <asp:Button ID="SaveBtn" runat="server" /> <asp:Button ID="DelBtn" runat="server" />
                    <asp:Button ID="QueryBtn" runat="server" Text="Query" style="display:none" />
                    <belneren:iTextBox ID="requestpgid" runat="server" style="display:none" />
                    <belneren:iTextBox ID="pgidedit" runat="server" style="display:none" />
                    <belneren:iTextBox ID="imagepath" runat="server" style="display:none" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
