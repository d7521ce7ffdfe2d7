<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genreportfield.aspx.vb" Inherits="Belneren.Web.Gen.genReportField" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ReportField</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td><td><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pgid"></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral3" runat="server" Text="群組" /></td><td><belneren:iDropDownList ID="gid" runat="server" DataTextField="gid" DataValueField="gid"></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral4" runat="server" Text="欄位代號" /></td><td><belneren:iTextBox ID="fid" runat="server" AllowNull="false" Title="欄位代號" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral5" runat="server" Text="報表欄名" /></td><td><belneren:iTextBox ID="fnameg" runat="server" /> <belneren:iTextBox ID="titlekey2" runat="server" />
                <belneren:iShowDialog ID="ishow2" runat="server" DialogUrl="setALLHandle.aspx" DialogWidth="500" DialogHeight="300">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="Const" ParameterHeader="pt" ParameterValue="lan2" />
                        <belneren:iShowDialogParameter ParameterType="Const" ParameterHeader="tbname" ParameterValue="apfield" />
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="gid" ParameterValue="gid" />
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="fid" ParameterValue="fid" />
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="titlekey" ParameterValue="titlekey2" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="titlekey2" />
                    </Parameters>
                </belneren:iShowDialog></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral8" runat="server" Text="順序" /></td><td><belneren:iTextBox ID="porder" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral6" runat="server" Text="資料型態" /></td><td><belneren:iDropDownList ID="fieldtype" runat="server"><asp:ListItem Value="string" Text="字串" /><asp:ListItem Value="numeric" Text="數值" /><asp:ListItem Value="int" Text="整數" /><asp:ListItem Value="money" Text="金額" /><asp:ListItem Value="intmoney" Text="整數金額" /><asp:ListItem Value="date" Text="日期" /><asp:ListItem Value="month" Text="月份" /><asp:ListItem Value="idy" Text="自動編號" /></belneren:iDropDownList> <belneren:iTextBox ID="databasetype" runat="server" style="display:none" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral32" runat="server" Text="小數位數" /></td><td><belneren:iTextBoxNumeric ID="precision" runat="server" NumericType="ItemIsInt" /> <belneren:iCheckBox ID="separator" runat="server" Text="千分位" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral10" runat="server" Text="標題樣式" /></td><td><belneren:iTextBox ID="titleStyles" runat="server" Width="300px" />
                <belneren:iShowDialog ID="IShowDialog1" runat="server" DialogUrl="setStyle.aspx">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="styleStr" ParameterValue="titleStyles" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="titleStyles" />
                    </Parameters>
                </belneren:iShowDialog></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral12" runat="server" Text="資料樣式" /></td><td><belneren:iTextBox ID="dataStyles" runat="server" Width="300px" />
                <belneren:iShowDialog ID="IShowDialog2" runat="server" DialogUrl="setStyle.aspx">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="styleStr" ParameterValue="dataStyles" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="dataStyles" />
                    </Parameters>
                </belneren:iShowDialog></td></tr>
            <tr><td class="title"></td><td><belneren:iCheckBox ID="isdisplay" runat="server" Text="顯示" /> <belneren:iCheckBox ID="isgroup" runat="server" Text="群組" /> <belneren:iCheckBox ID="suppresszero" runat="server" Text="不顯示零" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral27" runat="server" Text="群組方式" /></td><td><belneren:iDropDownList ID="grouptype" runat="server"><asp:ListItem Value="none" Text="" /><asp:ListItem Value="sum" Text="合計" /><asp:ListItem Value="avg" Text="平均" /><asp:ListItem Value="count" Text="筆數" /><asp:ListItem Value="max" Text="最大" /><asp:ListItem Value="min" Text="最小" /></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral28" runat="server" Text="合計方式" /></td><td><belneren:iDropDownList ID="totaltype" runat="server"><asp:ListItem Value="none" Text="" /><asp:ListItem Value="sum" Text="合計" /><asp:ListItem Value="avg" Text="平均" /><asp:ListItem Value="count" Text="筆數" /><asp:ListItem Value="max" Text="最大" /><asp:ListItem Value="min" Text="最小" /></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral29" runat="server" Text="下一層連結" /></td><td><belneren:iTextBox ID="nextlevellink" runat="server" Width="300px" /> <belneren:iTextBox ID="nextlevellink2" runat="server" style="display:none" /> <input type="button" value="..." onclick="OpenNextLevelLink('SetNextLevelLink.aspx','nextlevellink','gid')" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral14" runat="server" Text="查詢" /></td><td><belneren:iCheckBox ID="Isquery" runat="server" Text="查詢欄位" /> <belneren:iCheckBox ID="isdisplayqr" runat="server" Text="顯示" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral15" runat="server" Text="欄位名稱" /></td><td><belneren:iTextBox ID="fname" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral7" runat="server" Text="查詢順序" /></td><td><belneren:iTextBox ID="porderg" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral40" runat="server" Text="控制項" /></td><td><belneren:iDropDownList ID="codeft" runat="server" AutoPostBack="true"><asp:ListItem Value="01" Text="文字框" /><asp:ListItem Value="02" Text="勾選" /><asp:ListItem Value="03" Text="下拉選單" /><asp:ListItem Value="04" Text="選項按鈕" /><asp:ListItem Value="05" Text="多行文字" /><asp:ListItem Value="06" Text="空白" /><asp:ListItem Value="08" Text="標籤" /><asp:ListItem Value="09" Text="勾選清單" /><asp:ListItem Value="10" Text="按鈕" /><asp:ListItem Value="11" Text="查詢視窗" /><asp:ListItem Value="12" Text="下拉輸入" /><asp:ListItem Value="13" Text="腳本按鈕" /><asp:ListItem Value="14" Text="圖片" /><asp:ListItem Value="15" Text="日期區間" /><asp:ListItem Value="16" Text="匯入按鈕" /><asp:ListItem Value="17" Text="HTML編輯器" /></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral38" runat="server" Text="查詢條件" /></td><td><belneren:iDropDownList ID="codeqr" runat="server"><asp:ListItem Value="" Text="" /><asp:ListItem Value="01" Text="等於" /><asp:ListItem Value="02" Text="介於" /><asp:ListItem Value="03" Text="大於" /><asp:ListItem Value="04" Text="小於" /><asp:ListItem Value="08" Text="類似" /></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral42" runat="server" Text="顯示方式" /></td><td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="displaytype" runat="server" DataTextField="Name" DataValueField="ID"></belneren:iDropDownList></ContentTemplate></asp:UpdatePanel> <belneren:iCheckBox ID="autopb" runat="server" Text="自動回傳" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral26" runat="server" Text="跨欄" /></td><td><belneren:iDropDownList ID="colspan" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="2" Text="2" /><asp:ListItem Value="3" Text="3" /><asp:ListItem Value="4" Text="4" /></belneren:iDropDownList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral25" runat="server" Text="查詢資料型態" /></td><td><belneren:iDropDownList ID="fieldtype2" runat="server"><asp:ListItem Value="string" Text="字串" /><asp:ListItem Value="numeric" Text="數值" /><asp:ListItem Value="int" Text="整數" /><asp:ListItem Value="money" Text="金額" /><asp:ListItem Value="intmoney" Text="整數金額" /><asp:ListItem Value="date" Text="日期" /><asp:ListItem Value="month" Text="月份" /><asp:ListItem Value="idy" Text="自動編號" /></belneren:iDropDownList> <belneren:iCheckBox ID="allownull" runat="server" Text="允許空白" /> 連動欄位 <belneren:iTextBox ID="changeby" runat="server" />
                <belneren:iShowDialog ID="changeByDia" runat="server" DialogUrl="SelectChangeByFields.aspx">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="changeByStr" ParameterValue="changeby" />
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="gid" ParameterValue="gid" />
                        <belneren:iShowDialogParameter ParameterType="Const" ParameterHeader="fieldtype" ParameterValue="g" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="changeby" />
                    </Parameters>
                </belneren:iShowDialog> <belneren:iCheckBox ID="IsPrint" runat="server" Text="列印" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral24" runat="server" Text="" /></td><td><belneren:iCheckBox ID="isdisable" runat="server" Text="停用" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral41" runat="server" Text="預設方式" /></td><td><belneren:iDropDownList ID="codedf" runat="server"><asp:ListItem Value="" Text="" /><asp:ListItem Value="01" Text="Session" /><asp:ListItem Value="02" Text="Table" /><asp:ListItem Value="03" Text="今天" /><asp:ListItem Value="07" Text="現在時間" /><asp:ListItem Value="04" Text="本月" /><asp:ListItem Value="05" Text="今年" /><asp:ListItem Value="06" Text="最大值" /><asp:ListItem Value="dc" Text="常數" /><asp:ListItem Value="dh" Text="自動編號" /><asp:ListItem Value="dq" Text="自動編號(SQL)" /><asp:ListItem Value="ds" Text="SQL" /></belneren:iDropDownList> <belneren:iTextBox ID="definedf" runat="server" Width="200px" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral22" runat="server" Text="查詢標題樣式" /></td><td><belneren:iTextBox ID="titleStylesg" runat="server" Width="300px" />
                <belneren:iShowDialog ID="IShowDialog3" runat="server" DialogUrl="setStyle.aspx">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="styleStr" ParameterValue="titleStylesg" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="titleStylesg" />
                    </Parameters>
                </belneren:iShowDialog></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral23" runat="server" Text="查詢資料樣式" /></td><td><belneren:iTextBox ID="dataStylesg" runat="server" Width="300px" />
                <belneren:iShowDialog ID="IShowDialog4" runat="server" DialogUrl="setStyle.aspx">
                    <Parameters>
                        <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="styleStr" ParameterValue="dataStylesg" />
                        <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="dataStylesg" />
                    </Parameters>
                </belneren:iShowDialog></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral16" runat="server" Text="來源資料表" /></td><td><belneren:iTextBox ID="extbname" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral17" runat="server" Text="顯示欄位" /></td><td><belneren:iTextBox ID="datatextd" runat="server" /> <belneren:iCheckBox ID="isblankD" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral18" runat="server" Text="值欄位" /></td><td><belneren:iTextBox ID="datavalued" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral19" runat="server" Text="條件" /></td><td><belneren:iTextBox ID="DDLConditions" runat="server" Width="300px" /></td></tr>
        </table>
        </belneren:iPanel>
        <belneren:iButton ID="btnSave" runat="server" Text="存檔" />
    </form>
</body>
</html>
