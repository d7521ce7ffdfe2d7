Option Strict On
Option Explicit On


Partial Public Class bas010197f

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''Panel1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbid 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents tbid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral2 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbname 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents tbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral3 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''memo 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Grid1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
