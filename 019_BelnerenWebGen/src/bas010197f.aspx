<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="bas010197f.aspx.vb" Inherits="Belneren.Web.Gen.bas010197f" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料表欄位說明</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="資料表：" /></td>
                    <td><belneren:iTextBox ID="tbid" runat="server" /></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral2" runat="server" Text="名稱：" /></td>
                    <td><belneren:iTextBox ID="tbname" runat="server" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral3" runat="server" Text="流程：" /></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" DataTextField="name" DataValueField="pid" /></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral4" runat="server" Text="備註：" /></td>
                    <td><belneren:iTextBox ID="memo" runat="server" /></td>
                </tr>
            </table>
        </belneren:iPanel>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <belneren:iDentityColumn HeaderText="No" />
                <belneren:iBoundColumn DataTextField="fid" HeaderText="欄位" />
                <asp:TemplateColumn HeaderText="說明"><ItemTemplate><belneren:iTextBox ID="fname" runat="server" Text='<%# Eval("fname") %>' /></ItemTemplate></asp:TemplateColumn>
                <belneren:iBoundColumn DataTextField="ftype" HeaderText="型態" />
                <belneren:iBoundColumn DataTextField="flength" HeaderText="長度" />
                <belneren:iBoundColumn DataTextField="fnull" HeaderText="可空白" />
                <belneren:iBoundColumn DataTextField="fkeys" HeaderText="主鍵" />
                <belneren:iBoundColumn DataTextField="defaultval" HeaderText="預設值" />
                <belneren:iBoundColumn DataTextField="isidentity" HeaderText="自動編號" />
                <belneren:iBoundColumn DataTextField="seed" HeaderText="起始" />
                <belneren:iBoundColumn DataTextField="incremental" HeaderText="遞增" />
                <belneren:iBoundColumn DataTextField="fname" HeaderText="原說明" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
