Option Strict On
Option Explicit On

Partial Public Class gen01fieldf

    '''<summary>
    '''Head1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''Panel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents fid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''IsDisplayTitle 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents IsDisplayTitle As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''fname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents fname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ishow As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''titlekey1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents titlekey1 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents fieldtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral32 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral32 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''precision 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents precision As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''separator 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents separator As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral10 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''maxlength 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents maxlength As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeft 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral30 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral30 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''displaytype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents displaytype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral9 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''colspan 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents colspan As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''databasetype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents databasetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral12 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''excludetype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents excludetype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral13 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral13 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''excludechars 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents excludechars As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''AllowNull 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents AllowNull As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''IsDisplay 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents IsDisplay As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''autopb 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents autopb As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''autopbDia 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents autopbDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''isdisable 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isdisable As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isgroup 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isgroup As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isSaveAdd 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isSaveAdd As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isSaveEdit 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isSaveEdit As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral11 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleStyles 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents titleStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents IShowDialog1 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral14 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataStyles 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents dataStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents IShowDialog2 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral15 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral15 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtip 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents fieldtip As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ishow3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''titlekey3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents titlekey3 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral31 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral31 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''memo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral16 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''extbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents extbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral17 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextd 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents datatextd As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isblankD 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isblankD As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral18 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datavalued 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents datavalued As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral19 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''DDLConditions 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral22 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral22 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral20 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral20 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents codedf As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''insertdf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents insertdf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''updatedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents updatedf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''alwaysdf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents alwaysdf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''changeby 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents changeby As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''changeByDia 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents changeByDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral21 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral21 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''definedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents definedf As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral24 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forproperty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents forproperty As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral26 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral26 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral25 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral25 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral27 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral27 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forefunction 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents forefunction As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral28 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral28 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''IShowDialog3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents IShowDialog3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''pagetype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pagetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral29 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral29 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''msgval 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents msgval As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''setjavascript 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents setjavascript As Global.Belneren.Web.UI.WebControls.iLiteral
    '''<summary>
    '''bodyno 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents bodyno As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden

    '''<summary>
    '''btnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位的宣告位置從設計工具到程式碼後置檔。
    '''</remarks>
    Protected WithEvents btnSave As Global.Belneren.Web.UI.WebControls.iButton
End Class
