<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0204.aspx.vb" Inherits="Belneren.Web.Gen.GEN0204" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料表清單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="generate_batch" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="true" PageSize="20" BorderWidth="1">
            <Columns>
                <belneren:iBoundColumn DataTextField="tbid" HeaderText="資料表" />
                <belneren:iBoundColumn DataTextField="tbname" HeaderText="名稱" />
                <belneren:iBoundColumn DataTextField="pkey" HeaderText="主鍵" />
                <belneren:iBoundColumn DataTextField="pid" HeaderText="流程" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
