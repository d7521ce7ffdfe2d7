Partial Public Class gen02Detail

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''IPanel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents IPanel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''dbname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents dbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents ishow As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''maintitle 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents maintitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''targetchild 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents targetchild As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''pid2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents pid2 As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ghid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents ghid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''updid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents updid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''updtime 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents updtime As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''addcondition 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''btnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''gid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前先移動宣告至設計工具產生的檔案。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
