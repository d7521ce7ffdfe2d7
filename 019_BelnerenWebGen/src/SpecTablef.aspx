<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecTablef.aspx.vb" Inherits="Belneren.Web.Gen.SpecTablef" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>虛擬資料表</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <belneren:iMasterFormToolBar ID="btn" runat="server"></belneren:iMasterFormToolBar>
        <belneren:iPanel ID="Panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="資料表代號："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="tbid" runat="server"></belneren:iTextBox></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral2" runat="server" Text="資料表名稱："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="name" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral3" runat="server" Text="流程："></belneren:iLiteral></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral4" runat="server" Text="說明："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="memo" runat="server"></belneren:iTextBox></td>
                </tr>
            </table>
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
            <belneren:iTextBox ID="fid" runat="server"></belneren:iTextBox>
            <belneren:iTextBox ID="fname" runat="server"></belneren:iTextBox>
            <belneren:iDropDownList ID="ftype" runat="server"></belneren:iDropDownList>
            <belneren:iTextBoxNumeric ID="flength" runat="server"></belneren:iTextBoxNumeric>
            <belneren:iTextBox ID="fmemo" runat="server"></belneren:iTextBox>
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" style="display:none">
            <belneren:iTextBox ID="Itextbox1" runat="server"></belneren:iTextBox>
        </belneren:iPanel>
        <asp:Button ID="QueryBtn" runat="server" Text="查詢欄位"></asp:Button>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <belneren:iEditGridView ID="GridView1" runat="server" AutoGenerateColumns="false" TableName="aptablefields">
                    <Columns>
                        <belneren:iBoundField DataValueField="tbid" HeaderText="tbid" isDisplay="false" />
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位代號" ControlType="TextBox" isPrimaryKey="true" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="欄位名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="ftype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="flength" HeaderText="長度" ControlType="TextBoxNumeric" />
                        <belneren:iBoundField DataValueField="fmemo" HeaderText="說明" ControlType="TextBox" />
                    </Columns>
                </belneren:iEditGridView>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
