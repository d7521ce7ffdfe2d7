<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecSelectFields.aspx.vb" Inherits="Belneren.Web.Gen.SpecSelectFields" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>選擇欄位</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 左邊(未選)移到右邊(已選):記入 selectedValue;右邊移回左邊:記入 DeletedID
        function moveFields(fromId, toId, addId, removeId) {
            var from = document.getElementById(fromId), to = document.getElementById(toId);
            var add = document.getElementById(addId), remove = document.getElementById(removeId);
            for (var i = from.options.length - 1; i >= 0; i--) {
                var o = from.options[i];
                if (!o.selected) continue;
                var v = ',' + remove.value + ',';
                if (v.indexOf(',' + o.value + ',') > -1) remove.value = v.replace(',' + o.value + ',', ',').replace(/^,|,$/g, '');
                else add.value = add.value == '' ? o.value : add.value + ',' + o.value;
                from.removeChild(o);
                to.appendChild(o);
            }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td><belneren:iLiteral ID="ILiteral8" runat="server" Text="資料表："></belneren:iLiteral></td>
                <td><belneren:iTextBox ID="tbname" runat="server" ReadOnly="true"></belneren:iTextBox>
                    <belneren:iTextBox ID="gid" runat="server" ReadOnly="true"></belneren:iTextBox>
                    <belneren:iTextBox ID="pid" runat="server" ReadOnly="true"></belneren:iTextBox>
                    <belneren:iTextBox ID="pgid" runat="server" ReadOnly="true"></belneren:iTextBox></td>
            </tr>
        </table>
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td><belneren:iLiteral ID="ILiteral9" runat="server" Text="欄位："></belneren:iLiteral><br />
                    <belneren:iListBox ID="fid" runat="server" SelectionMode="Multiple" Rows="15" DataTextField="fname" DataValueField="fid"></belneren:iListBox></td>
                <td>
                    <input type="button" value="&gt;" onclick="moveFields('fid', 'fid2', 'selectedValue', 'DeletedID')" /><br />
                    <input type="button" value="&lt;" onclick="moveFields('fid2', 'fid', 'DeletedID', 'selectedValue')" />
                </td>
                <td><br /><belneren:iListBox ID="fid2" runat="server" SelectionMode="Multiple" Rows="15" DataTextField="fname" DataValueField="fid"></belneren:iListBox></td>
            </tr>
        </table>
        <input type="hidden" id="DeletedID" runat="server" />
        <input type="hidden" id="selectedValue" runat="server" />
        <asp:Button ID="SaveBtn" runat="server" Text="存檔"></asp:Button>
    </form>
</body>
</html>
