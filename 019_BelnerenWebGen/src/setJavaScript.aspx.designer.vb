Partial Public Class setJavaScript

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''codept 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents codept As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''fnName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents fnName As Global.System.Web.UI.WebControls.XmlDataSource

    '''<summary>
    '''forproperty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents forproperty As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''trField 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents trField As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''trFunction 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents trFunction As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''msgval 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msgval As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''codeft 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''msgvalhead 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents msgvalhead As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''fid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents fid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pagetype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents pagetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''forefunction 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents forefunction As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''flag 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告從 Designer 檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents flag As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
