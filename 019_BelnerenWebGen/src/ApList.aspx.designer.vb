Option Strict On
Option Explicit On


Partial Public Class GEN010201

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iBatchToolBar

    '''<summary>
    '''BtnExcute 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents BtnExcute As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''endpgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents endpgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Grid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 移動宣告至設計工具檔案。
    '''</remarks>
    Protected WithEvents Grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
