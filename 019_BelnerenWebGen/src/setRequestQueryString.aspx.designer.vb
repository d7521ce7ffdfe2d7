Option Strict On
Option Explicit On


Partial Public Class SetRequestQueryString

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''DataGrid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告從欄位移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
