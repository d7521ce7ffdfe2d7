Partial Public MustInherit Class btnbf

    '''<summary>
    '''btnupdate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnupdate As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''buttonclick 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents buttonclick As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''msg2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msg2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnyes 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnyes As Global.System.Web.UI.WebControls.ImageButton
End Class
