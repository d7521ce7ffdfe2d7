<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Sta.reportform" %>
<%@ Register TagPrefix="sta" TagName="btnhandle" Src="btnhandle.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ReportForm</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="../common/common.js"></script>
    <script type="text/javascript">
        // 送出前:可查詢欄位(AllQueryField)選取的第一個為列(fieldV)、第二個為欄(fieldH),合計欄位(SumField)選取的為SumField_Value
        function staSubmit(form) {
            var q = [], s = [], i, o = form.AllQueryField.options, p = form.SumField.options;
            for (i = 0; i < o.length; i++) if (o[i].selected) q.push(o[i].value);
            for (i = 0; i < p.length; i++) if (p[i].selected) s.push(p[i].value);
            form.fieldV.value = q[0] || ''; form.fieldH.value = q[1] || ''; form.SumField_Value.value = s.join(',');
            return true;
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server" onsubmit="return staSubmit(this);">
        <sta:btnhandle ID="btnhandle1" runat="server" />
        <asp:Table ID="InputTable" runat="server" CssClass="form" />
        <table class="form">
            <tr>
                <td><belneren:iListBox ID="AllQueryField" runat="server" SelectionMode="Multiple" DataTextField="fname" DataValueField="fid" Rows="6" /></td>
                <td><belneren:iListBox ID="SumField" runat="server" SelectionMode="Multiple" DataTextField="fname" DataValueField="fid" Rows="6" /></td>
                <td><belneren:iRadioButtonList ID="sameRatio" runat="server" /></td>
            </tr>
        </table>
        <input type="hidden" id="fieldV" name="fieldV" />
        <input type="hidden" id="fieldH" name="fieldH" />
        <input type="hidden" id="SumField_Value" name="SumField_Value" />
        <asp:Table ID="ReportTable" runat="server" GridLines="Both" CellSpacing="0" />
    </form>
</body>
</html>
