Option Strict On
Option Explicit On


Partial Public Class backupfile

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''pid 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''IDataGrid1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents IDataGrid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
