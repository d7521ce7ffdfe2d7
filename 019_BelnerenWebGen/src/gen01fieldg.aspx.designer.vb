Option Strict On
Option Explicit On

Partial Public Class gen01fieldg

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''Panel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''bodyno 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents bodyno As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents fid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents fname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ishow As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''titlekey1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents titlekey1 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''extbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents extbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents fieldtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''databasetype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents databasetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral31 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral31 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''precision 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents precision As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''separator 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents separator As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral10 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleStyles 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents titleStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IShowDialog1 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral12 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataStyles 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents dataStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IShowDialog2 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''ishplink 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ishplink As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''IsDisplay 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IsDisplay As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''IsPrint 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IsPrint As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isorder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents isorder As Global.Belneren.Web.UI.WebControls.iRadioButtonList

    '''<summary>
    '''Iliteral14 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Isquery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Isquery As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral15 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral15 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeqr 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents codeqr As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral25 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral25 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''nextlevellink 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents nextlevellink As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isdisplayqr 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents isdisplayqr As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral16 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeft 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral17 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents codedf As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''autopb 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents autopb As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''autopbDia 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents autopbDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''changeby 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents changeby As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''changeByDia 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents changeByDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''AllowNull 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents AllowNull As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral26 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral26 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''displaytype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents displaytype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral27 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral27 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleClassNameg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents titleClassNameg As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral28 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral28 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleStylesg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents titleStylesg As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IShowDialog3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''ILiteral29 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral29 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataClassNameg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents dataClassNameg As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral30 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents ILiteral30 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataStylesg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents dataStylesg As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents IShowDialog4 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral18 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''definedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents definedf As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral19 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextd 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents datatextd As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral20 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral20 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datavalued 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents datavalued As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isblankD 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents isblankD As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral21 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral21 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''DDLConditions 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents DDLConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral22 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral22 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral23 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral23 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextl 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents datatextl As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral24 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents Iliteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''JoinConditions 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents JoinConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''btnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 
    '''將欄位宣告從設計工具檔案移到字側檔案。
    '''</remarks>
    Protected WithEvents btnSave As Global.Belneren.Web.UI.WebControls.iButton
End Class
