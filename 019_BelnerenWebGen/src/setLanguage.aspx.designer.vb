Option Strict On
Option Explicit On


Partial Public Class setLanguage

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ILiteral40 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents ILiteral40 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''lbl 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents lbl As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lgkey 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents lgkey As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents gid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''fid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents fid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents pid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents tbname As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''code 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents code As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pt 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents pt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DataGrid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''btnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將宣告從設計工具檔案移到程式碼背後檔案。
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
End Class
