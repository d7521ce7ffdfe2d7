Option Strict On
Option Explicit On


Partial Public Class setStyle

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''font_size 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents font_size As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''underline 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents underline As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''bold 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents bold As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''italic 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents italic As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''word_wrap 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents word_wrap As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''width 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents width As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''height 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents height As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''valuewidth 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents valuewidth As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''valueheight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents valueheight As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''dialogwidth 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents dialogwidth As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''dialogheight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents dialogheight As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''styleText 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents styleText As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
