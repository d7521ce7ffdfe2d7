Option Strict On
Option Explicit On

Partial Public Class gen01model

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''panel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''name 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents name As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ddate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ddate As Global.Belneren.Web.UI.WebControls.iTextBoxDate

    '''<summary>
    '''ILiteral14 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''apmenucode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents apmenucode As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codept 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents codept As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeap 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents codeap As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral13 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral13 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''isdisplay 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isdisplay As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbnamem 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents tbnamem As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral9 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbnames 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents tbnames As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''oPid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents oPid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Iliteral10 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Iliteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''isDeleteBody 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents isDeleteBody As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral15 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral15 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''leftcols 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents leftcols As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''loadaftersave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents loadaftersave As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral11 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''qrycheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents qrycheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''inscheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents inscheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''delcheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents delcheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''updcheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents updcheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''rptcheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents rptcheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''dinscheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents dinscheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''dupdcheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents dupdcheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ddelcheck 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ddelcheck As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral16 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgmemo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents pgmemo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''specpic 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents specpic As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral17 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents ILiteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''playmemo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置: 從設計工具移動控制項宣告到程式碼後置檔。
    '''</remarks>
    Protected WithEvents playmemo As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
