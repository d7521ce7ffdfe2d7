<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0201g.aspx.vb" Inherits="Belneren.Web.Gen.GEN0201g" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業說明</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 選一個作業:表頭開它的說明,表身列出與新增它的說明文字(容器的 headform/bodygrid/bodyform 框架)
        function openhelp(pgid) {
            var p = encodeURIComponent(pgid), d = parent.document;
            if (parent === window || !d.getElementById('headform')) { window.location.href = 'GEN0201f.aspx?pgid=' + p; return; }
            d.getElementById('headform').src = 'GEN0201f.aspx?pgid=' + p;
            if (d.getElementById('bodygrid')) d.getElementById('bodygrid').src = 'GEN0201bg.aspx?pgid2=' + p + '&pgid=' + p;
            if (d.getElementById('bodyform')) d.getElementById('bodyform').src = 'GEN0201bf.aspx?npg=newload&pgid2=' + p;
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterGridToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">流程：</td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="true" PageSize="15" BorderWidth="1">
            <Columns>
                <belneren:iDentityColumn HeaderText="No" />
                <belneren:iHyperLinkColumn DataNavigateUrlField="pgid" DataNavigateUrlFormatString="javascript:openhelp('{0}')" DataTextField="pgid" HeaderText="pgid" />
                <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
                <belneren:iBoundColumn DataTextField="porder" HeaderText="porder" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
