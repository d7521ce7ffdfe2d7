Option Strict On
Option Explicit On


Partial Public Class AboutWork

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''grid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''memo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents ishow As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''AddBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents AddBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DelBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents DelBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SaveBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents SaveBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''requestpgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents requestpgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pgidedit 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents pgidedit As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''imagepath 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents imagepath As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''QueryBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告欄位到 Designer 檔案。
    '''</remarks>
    Protected WithEvents QueryBtn As Global.System.Web.UI.WebControls.Button
End Class
