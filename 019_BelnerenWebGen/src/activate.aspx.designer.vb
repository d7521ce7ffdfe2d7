Option Strict On
Option Explicit On


Partial Public Class Activate

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ProductCode 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProductCode As Global.Belneren.Web.UI.WebControls.iLabel

    '''<summary>
    '''ProductNameCN 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProductNameCN As Global.Belneren.Web.UI.WebControls.iLabel

    '''<summary>
    '''ProductVersion 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProductVersion As Global.Belneren.Web.UI.WebControls.iLabel

    '''<summary>
    '''custid 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents custid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ProductNo 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProductNo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ProductNoRuntime 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProductNoRuntime As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''msgErr 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msgErr As Global.Belneren.Web.UI.WebControls.iLabel

    '''<summary>
    '''ActivateBtn 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ActivateBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''NoActivateBtn 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計器檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents NoActivateBtn As Global.System.Web.UI.WebControls.Button
End Class
