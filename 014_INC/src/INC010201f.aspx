<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010201f" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010201f</title>
</head>
<body>
    <form id="inc010201f" runat="server">
    <belneren:iMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_hid" runat="server" /></td><td><belneren:iTextBox ID="hid" runat="server" ReadOnly="true" /><belneren:iTextBox ID="compid" runat="server" style="display:none" /><belneren:iTextBox ID="yymm" runat="server" style="display:none" /></td>
                <td class="title"><asp:Label ID="FD1_inc010201f_ddate" runat="server" /></td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_ddate1" runat="server" /></td><td><belneren:iSelectDate ID="ddate1" runat="server" /></td>
                <td class="title"><asp:Label ID="FD1_inc010201f_ddate2" runat="server" /></td><td><belneren:iSelectDate ID="ddate2" runat="server" /></td></tr>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_custid" runat="server" /></td><td><belneren:iDropDownInput ID="custid" runat="server" DataSchema="inc010201f" FieldID="custid" AutoPostBack="true" OnOnSelectedChange="custid_OnSelectedChange" /></td>
                <td class="title"><asp:Label ID="FD1_inc010201f_empid" runat="server" /></td><td><belneren:iDropDownInput ID="empid" runat="server" DataSchema="inc010201f" FieldID="empid" /></td></tr>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_ordid" runat="server" /></td><td colspan="3"><belneren:iDropDownInput ID="ordid" runat="server" DataSchema="inc010201f" FieldID="ordid" /></td></tr>
        </table>
        <belneren:iDataGrid ID="grid2" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><belneren:iCheckBox ID="Checkbox" runat="server" /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate>
                    <belneren:iTextBox ID="sethid" runat="server" Width="50" Text='<%# DataBinder.Eval(Container.DataItem, "sethid") %>' />
                    <belneren:iTextBox ID="setname" runat="server" Width="90" Text='<%# DataBinder.Eval(Container.DataItem, "setname") %>' />
                    <belneren:iTextBox ID="codeias" runat="server" style="display:none" Text='<%# DataBinder.Eval(Container.DataItem, "codeias") %>' />
                    <belneren:iTextBox ID="codeiasname" runat="server" Width="50" Text='<%# DataBinder.Eval(Container.DataItem, "codeiasname") %>' />
                </ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iTextBoxNumeric ID="amt" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "amt") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iTextBox ID="recchkid" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "recchkid") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownInput ID="bankid" runat="server" DataSchema="inc010201f" FieldID="bankid" iValue='<%# DataBinder.Eval(Container.DataItem, "bankid") %>' Text='<%# DataBinder.Eval(Container.DataItem, "name") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate>
                    <belneren:iTextBox ID="coursebid" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "coursebid") %>' />
                    <belneren:iDropDownInput ID="temphid" runat="server" DataSchema="inc010201f" FieldID="temphid" iValue='<%# DataBinder.Eval(Container.DataItem, "temphid") %>' Text='<%# DataBinder.Eval(Container.DataItem, "tempname") %>' />
                    <belneren:iDropDownInput ID="codeacf" runat="server" DataSchema="inc010201f" FieldID="codeacf" iValue='<%# DataBinder.Eval(Container.DataItem, "codeacf") %>' Text='<%# DataBinder.Eval(Container.DataItem, "acfname") %>' />
                </ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownInput ID="deptid" runat="server" DataSchema="inc010201f" FieldID="deptid" iValue='<%# DataBinder.Eval(Container.DataItem, "deptid") %>' Text='<%# DataBinder.Eval(Container.DataItem, "deptname") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iTextBox ID="memo1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "memo") %>' /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </belneren:iDataGrid>
        <asp:Button ID="Addbtn" runat="server" OnClick="Addbtn_Click" />
        <asp:Button ID="delBtn" runat="server" OnClick="delBtn_Click1" />
        <table>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_periodtot" runat="server" /></td><td><belneren:iTextBoxNumeric ID="periodtot" runat="server" /></td>
                <td class="title"><asp:Label ID="FD1_inc010201f_seltotal" runat="server" /></td><td><belneren:iTextBoxNumeric ID="seltotal" runat="server" /></td></tr>
            <tr><td class="title"><asp:Label ID="FD1_inc010201f_total" runat="server" /></td><td><belneren:iTextBoxNumeric ID="total" runat="server" /></td>
                <td class="title"><asp:Label ID="FD1_inc010201f_subtotal" runat="server" /></td><td><belneren:iTextBoxNumeric ID="subtotal" runat="server" /></td></tr>
        </table>
        <belneren:iTextBox ID="nextcheck" runat="server" style="display:none" />
        <belneren:iTextBox ID="precheck" runat="server" style="display:none" />
        <belneren:iTextBox ID="checkcode" runat="server" style="display:none" />
    </belneren:iPanel>
    <belneren:iTextBox ID="allsethid" runat="server" style="display:none" />
    <asp:Button ID="autobtn" runat="server" OnClick="autobtn_Click" />
    <asp:DataGrid ID="Grid1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateColumn><ItemTemplate>
                <belneren:iTextBox ID="incsetname" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_incsetname") %>' />
                <belneren:iTextBox ID="incsethid" runat="server" style="display:none" Text='<%# DataBinder.Eval(Container.DataItem, "o_incsethid") %>' />
            </ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate><belneren:iTextBox ID="createdate" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_ddate") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate><belneren:iTextBox ID="ordid1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_hid") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate><belneren:iTextBox ID="icbodyno" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_icbodyno") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate><belneren:iTextBoxNumeric ID="credit" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_credit") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate><belneren:iTextBoxNumeric ID="ncredit" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_ncredit") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn><ItemTemplate>
                <belneren:iTextBoxNumeric ID="scredit" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "o_scredit") %>' />
                <asp:CheckBox ID="Checkbox2" runat="server" />
            </ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    </form>
</body>
</html>
