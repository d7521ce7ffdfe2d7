<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303Sent" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303Sent</title>
    <script type="text/javascript">
        function readerMail(id) { window.location = 'CRM010303Reader.aspx?SentOrIN=Sent&MailId=' + id; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:Button ID="DelBtn" runat="server" Text="刪除" OnClick="DelBtn_Click" />
    <asp:Button ID="RefreshBtn" runat="server" Text="重新整理" OnClick="RefreshBtn_Click" />
    <belneren:iDataGrid ID="iDataGrid1" runat="server" PageSize="20" OnPageIndexChanged="iDataGrid1_PageIndexChanged" OnSearchData="iDataGrid1_SearchData">
        <Columns>
            <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="delRecord" value="<%# Eval("mailid") %>" /></ItemTemplate></asp:TemplateColumn>
            <belneren:iHyperLinkColumn HeaderText="主旨" DataTextField="title" DataNavigateUrlField="hpstr" />
            <belneren:iBoundColumn HeaderText="收件人" DataField="senduser" />
            <belneren:iBoundColumn HeaderText="時間" DataField="ddatetime" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
