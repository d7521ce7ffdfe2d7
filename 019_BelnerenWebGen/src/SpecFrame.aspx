<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecFrame.aspx.vb" Inherits="Belneren.Web.Gen.SpecFrame" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>規格模式</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <div class="toolbar">
        <a href="SpecProcess.aspx?npg=newload" target="right">新增流程</a> |
        <a href="SpecForm.aspx?npg=newload" target="right">新增程式</a> |
        <a href="SpecTable.aspx" target="right">虛擬資料表</a>
    </div>
    <table cellspacing="0" cellpadding="0" border="0" width="100%">
        <tr>
            <td valign="top" style="width:260px"><iframe name="left" id="left" src="SpecGrid.aspx" style="width:260px;height:600px;border:0"></iframe></td>
            <td valign="top"><iframe name="right" id="right" src="SpecProcess.aspx?npg=newload" style="width:100%;height:600px;border:0"></iframe></td>
        </tr>
    </table>
</body>
</html>
