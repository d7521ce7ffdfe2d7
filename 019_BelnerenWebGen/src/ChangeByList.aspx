<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ChangeByList.aspx.vb" Inherits="Belneren.Web.Gen.ChangeByList" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ChangeByList</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iDataGrid ID="grid1" runat="server" AllowPaging="false" CssClass="datagrid">
            <Columns>
                <asp:BoundColumn DataField="fid" />
                <asp:BoundColumn DataField="fname" />
                <asp:BoundColumn />
                <asp:BoundColumn DataField="changeby" HeaderText="連動欄位" />
                <asp:BoundColumn DataField="definedf" />
                <asp:BoundColumn DataField="insertdf" HeaderText="新增時" />
                <asp:BoundColumn DataField="updatedf" HeaderText="修改時" />
                <asp:BoundColumn DataField="alwaysdf" HeaderText="每次" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
