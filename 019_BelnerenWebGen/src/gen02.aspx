<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen02.aspx.vb" Inherits="Belneren.Web.Gen.GEN02" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>流程圖</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 步驟的對話框(gen01Handle → gen02detail),存檔關閉後重新整理步驟
        function OpenStep(gid) {
            var q = 'mode=gen02detail&pid=' + encodeURIComponent(document.getElementById('pid').value) + '&pgid=' + encodeURIComponent(document.getElementById('pgid').value);
            if (gid) q += '&gid=' + encodeURIComponent(gid);
            window.open('gen01Handle.aspx?' + q, 'step', 'width=600,height=400,resizable=yes');
        }
        function DeleteStep(gid) {
            if (!confirm('刪除 ' + gid + '?')) return;
            document.getElementById('giddel').value = gid;
            document.getElementById('RefreshBtn').click();
        }
        function GenDialogReturn() { document.getElementById('giddel').value = ''; document.getElementById('RefreshBtn').click(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="panel1" runat="server">
            <table class="form">
                <tr>
                    <td><belneren:iLiteral ID="ILiteral1" runat="server" Text="程式代號" /></td>
                    <td><belneren:iTextBox ID="pgid" runat="server" AllowNull="False" Title="程式代號" />
                        <belneren:iTextBox ID="codept" runat="server" Text="st" style="display:none" /></td>
                    <td><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式名稱" /></td>
                    <td><belneren:iTextBox ID="name" runat="server" />
                        <belneren:iShowDialog ID="ishow" runat="server" DialogUrl="setALLHandle.aspx?pt=st" />
                        <belneren:iTextBox ID="titlekey" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral3" runat="server" Text="系統" /></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" /></td>
                    <td><belneren:iLiteral ID="ILiteral14" runat="server" Text="子選單" /></td>
                    <td><asp:UpdatePanel ID="UpdatePanel5" runat="server" UpdateMode="Conditional"><ContentTemplate>
                        <belneren:iDropDownList ID="apmenucode" runat="server" DataTextField="name" DataValueField="code" />
                    </ContentTemplate></asp:UpdatePanel></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral4" runat="server" Text="順序" /></td>
                    <td><belneren:iTextBox ID="porder" runat="server" />
                        <belneren:iDropDownList ID="helpId" runat="server" style="display:none" /></td>
                    <td><belneren:iLiteral ID="ILiteral13" runat="server" Text="顯示於選單" /></td>
                    <td><belneren:iCheckBox ID="isdisplay" runat="server" Checked="true" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral5" runat="server" Text="日期" /></td>
                    <td><belneren:iTextBoxDate ID="ddate" runat="server" /></td>
                    <td>作業精靈的系統</td>
                    <td><belneren:iCheckBoxList ID="doc" runat="server" DataTextField="name" DataValueField="pid" RepeatDirection="Horizontal" /></td>
                </tr>
            </table>
        </belneren:iPanel>
        <div <%= pgmode %>>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                    <belneren:iGridView ID="IGridView1" runat="server" CssClass="datagrid">
                        <Columns>
                            <asp:BoundField DataField="updtime" HeaderText="順序" />
                            <asp:BoundField DataField="gid" HeaderText="步驟" />
                            <asp:BoundField DataField="maintitle" HeaderText="名稱" />
                            <asp:BoundField DataField="ghid" HeaderText="程式" />
                            <asp:BoundField DataField="updid" HeaderText="連結" />
                            <asp:TemplateField>
                                <ItemTemplate>
                                    <a href="javascript:void(0)" onclick="OpenStep('<%# Eval("gid") %>')">...</a>
                                    <a href="javascript:void(0)" onclick="DeleteStep('<%# Eval("gid") %>')">×</a>
                                </ItemTemplate>
                            </asp:TemplateField>
                        </Columns>
                    </belneren:iGridView>
                    <belneren:iTextBox ID="giddel" runat="server" style="display:none" />
                    <asp:Button ID="RefreshBtn" runat="server" Text="重新整理" />
                </ContentTemplate>
            </asp:UpdatePanel>
            <input type="button" value="新增步驟" onclick="OpenStep('')" />
        </div>
    </form>
</body>
</html>
