Option Strict On
Option Explicit On


Partial Public Class gen010105

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iBatchToolBar

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ImportFile 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ImportFile As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''Code 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Code As Global.Belneren.Web.UI.WebControls.iRadioButtonList

    '''<summary>
    '''Storeid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Storeid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''btnImport 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnImport As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''msg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ILiteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''OldProgId 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents OldProgId As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''NewProgId 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents NewProgId As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ILiteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ProgName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ProgName As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''StoreidCopy 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents StoreidCopy As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''CopyBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents CopyBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''msg2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要修改，請將宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msg2 As Global.System.Web.UI.WebControls.Label
End Class
