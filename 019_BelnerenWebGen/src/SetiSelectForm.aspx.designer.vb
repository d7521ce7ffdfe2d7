Option Strict On
Option Explicit On


Partial Public Class SetiSelectForm

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''XmlSetting 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents XmlSetting As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''XmlBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents XmlBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelectFormType 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents SelectFormType As Global.Belneren.Web.UI.WebControls.iRadioButtonList

    '''<summary>
    '''Iliteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''IsQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents IsQuery As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tWidth 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents tWidth As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tHeight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents tHeight As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral19 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''DDLConditions 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents DDLConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ExecuteBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents ExecuteBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpdatePanel5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel5 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ContentGrid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents ContentGrid As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''UpdatePanel6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel6 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''QueryGrid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents QueryGrid As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''UpdatePanel3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ContentGrid2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents ContentGrid2 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''UpdatePanel4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel4 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''QueryGrid2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents QueryGrid2 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''Iliteral18 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel8 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''datavalued 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents datavalued As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral17 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents UpdatePanel7 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''datatextd 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents datatextd As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''extbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents extbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral23 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral23 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextl 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents datatextl As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral24 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents Iliteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''JoinConditions 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 (位置:  aspx.designer.vb) 中的宣告以移動欄位宣告至
    '''分開的側錄檔。
    '''</remarks>
    Protected WithEvents JoinConditions As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
