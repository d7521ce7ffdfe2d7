<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="iRpsPublish.aspx.vb" Inherits="Belneren.Web.Gen.rpspublish" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>報表發佈</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">資料夾：</td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" /></td>
                <td><belneren:iButton ID="DeployBtn" runat="server" Text="發佈" /> <asp:Label ID="Label1" runat="server" ForeColor="Red" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="IDataGrid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="rid" runat="server" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iBoundColumn DataTextField="rps" HeaderText="檔案" />
                <belneren:iBoundColumn DataTextField="ddate" HeaderText="時間" />
                <belneren:iBoundColumn DataTextField="ftype" HeaderText="類型" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
