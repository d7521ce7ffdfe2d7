Partial Public MustInherit Class btnbatch

    '''<summary>
    '''btnquery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnquery As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnexecute 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnexecute As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''msg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pgname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pgname As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''buttonclick 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents buttonclick As Global.System.Web.UI.WebControls.TextBox
End Class
