<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01modelg.aspx.vb" Inherits="Belneren.Web.Gen.gen01modelg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>表單設定</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table class="form">
                <tr>
                    <td><belneren:iLiteral ID="ILiteral1" runat="server" Text="表單代號" /></td>
                    <td><belneren:iTextBox ID="gid" runat="server" AllowNull="False" Title="表單代號" /></td>
                    <td><belneren:iLiteral ID="ILiteral2" runat="server" Text="系統" /></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral3" runat="server" Text="程式" /></td>
                    <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
                        <belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pgid" />
                    </ContentTemplate></asp:UpdatePanel></td>
                    <td><belneren:iLiteral ID="ILiteral4" runat="server" Text="表單類型" /></td>
                    <td><belneren:iDropDownList ID="formtype" runat="server">
                        <asp:ListItem Value="g">主檔列表(g)</asp:ListItem>
                        <asp:ListItem Value="f">主檔表單(f)</asp:ListItem>
                        <asp:ListItem Value="bg">明細列表(bg)</asp:ListItem>
                        <asp:ListItem Value="bf">明細表單(bf)</asp:ListItem>
                        <asp:ListItem Value="QU">查詢(QU)</asp:ListItem>
                    </belneren:iDropDownList></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral5" runat="server" /></td>
                    <td><belneren:iTextBoxNumeric ID="numonpage" runat="server" NumericType="ItemIsInt" /></td>
                    <td><belneren:iLiteral ID="ILiteral10" runat="server" Text="上層頁面" /></td>
                    <td><asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
                        <belneren:iDropDownList ID="parentpage" runat="server" DataTextField="gid" DataValueField="gid" />
                    </ContentTemplate></asp:UpdatePanel></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral15" runat="server" Text="傳真" /></td>
                    <td><belneren:iCheckBox ID="isfax" runat="server" /></td>
                    <td><belneren:iLiteral ID="ILiteral16" runat="server" Text="表單頁面" /></td>
                    <td><asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
                        <belneren:iDropDownList ID="formpage" runat="server" DataTextField="gid" DataValueField="gid" />
                    </ContentTemplate></asp:UpdatePanel></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral14" runat="server" Text="應用類型" /></td>
                    <td><belneren:iDropDownList ID="codeap" runat="server" /></td>
                    <td><belneren:iLiteral ID="ILiteral17" runat="server" Text="說明" /></td>
                    <td><belneren:iTextBox ID="document" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral18" runat="server" Text="標題對齊" /></td>
                    <td><belneren:iRadioButtonList ID="mtalign" runat="server" RepeatDirection="Horizontal">
                        <asp:ListItem Value="1">左</asp:ListItem>
                        <asp:ListItem Value="2">中</asp:ListItem>
                        <asp:ListItem Value="3">右</asp:ListItem>
                    </belneren:iRadioButtonList></td>
                    <td><belneren:iLiteral ID="ILiteral6" runat="server" Text="功能" /></td>
                    <td>
                        <belneren:iCheckBox ID="isadd" runat="server" Text="新增" />
                        <belneren:iCheckBox ID="isdel" runat="server" Text="刪除" />
                        <belneren:iCheckBox ID="isquery" runat="server" Text="查詢" />
                        <belneren:iCheckBox ID="isedit" runat="server" Text="編輯" />
                        <belneren:iCheckBox ID="isrpt" runat="server" Text="列印" />
                        <belneren:iCheckBox ID="isupd" runat="server" Text="修改" />
                        <belneren:iCheckBox ID="isswitch" runat="server" Text="切換" />
                    </td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral7" runat="server" Text="資料表" /></td>
                    <td colspan="3"><belneren:iTextBox ID="tbname" runat="server" AutoPostBack="True" />
                        <belneren:iTextBox ID="otbname" runat="server" style="display:none" />
                        <belneren:iButton ID="Btn1" runat="server" Text="新增欄位" /></td>
                </tr>
                <tr>
                    <td colspan="4">
                        <table>
                            <tr>
                                <td><belneren:iLiteral ID="ILiteral8" runat="server" Text="資料表欄位" /><br />
                                    <belneren:iListBox ID="fid" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td>
                                <td><input type="button" value="&gt;&gt;" onclick="GenFields.add('fid','fid2','selectedValue','DeletedID')" /><br />
                                    <input type="button" value="&lt;&lt;" onclick="GenFields.remove('fid2','fid','selectedValue','DeletedID')" />
                                    <input type="hidden" id="DeletedID" runat="server" />
                                    <input type="hidden" id="selectedValue" runat="server" /></td>
                                <td><belneren:iLiteral ID="ILiteral9" runat="server" Text="表單欄位" /><br />
                                    <belneren:iListBox ID="fid2" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td>
                            </tr>
                        </table>
                    </td>
                </tr>
                <tr>
                    <td><belneren:iButton ID="GenerateTrigger" runat="server" Text="產生觸發程序" /></td>
                    <td colspan="3">
                        <belneren:iCheckBox ID="afterinsert" runat="server" Text="Insert" />
                        <belneren:iCheckBox ID="afterupdate" runat="server" Text="Update" />
                        <belneren:iCheckBox ID="afterdelete" runat="server" Text="Delete" /><br />
                        <belneren:iTextBox ID="insertsql" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /><br />
                        <belneren:iTextBox ID="deletesql" runat="server" TextMode="MultiLine" Rows="3" Columns="60" />
                    </td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral11" runat="server" Text="新增條件" /></td>
                    <td colspan="3"><belneren:iTextBox ID="addcondition" runat="server" Columns="60" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral12" runat="server" Text="修改條件" /></td>
                    <td colspan="3"><belneren:iTextBox ID="editcondition" runat="server" Columns="60" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral13" runat="server" Text="刪除條件" /></td>
                    <td colspan="3"><belneren:iTextBox ID="delcondition" runat="server" Columns="60" /></td>
                </tr>
                <tr>
                    <td><belneren:iButton ID="btnGenerateSQL" runat="server" Text="產生SQL" /></td>
                    <td colspan="3"><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
                        <belneren:iTextBox ID="qryfilter" runat="server" TextMode="MultiLine" Rows="4" Columns="60" />
                    </ContentTemplate></asp:UpdatePanel></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
