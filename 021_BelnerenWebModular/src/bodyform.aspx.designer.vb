Partial Public Class bodyform

    '''<summary>
    '''FormTable 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents FormTable As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''btnhandle1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改: 將欄位宣告從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnhandle1 As btnhandleb
End Class
