Option Strict On
Option Explicit On


Partial Public Class gen01SelectFields

    '''<summary>
    '''Head1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents tbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''tbnamemDia 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents tbnamemDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''btnPost 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents btnPost As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ILiteral8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents ILiteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral9 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents ILiteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents fid As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''DeletedID 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents DeletedID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''selectedValue 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents selectedValue As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''fid2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents fid2 As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''SaveBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際欄位宣告移至設計工具產生的檔案中。
    '''</remarks>
    Protected WithEvents SaveBtn As Global.Belneren.Web.UI.WebControls.iButton
End Class
