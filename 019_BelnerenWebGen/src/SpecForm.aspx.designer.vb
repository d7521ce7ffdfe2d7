Partial Public Class SpecForm

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''panel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''name 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents name As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ddate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ddate As Global.Belneren.Web.UI.WebControls.iTextBoxDate

    '''<summary>
    '''ILiteral14 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ILiteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel5 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel5 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''apmenucode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents apmenucode As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codept 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents codept As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral8 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbnamem 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents tbnamem As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral9 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents Iliteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbnames 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents tbnames As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''oPid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents oPid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''isdisplay 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents isdisplay As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''codeap 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents codeap As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral16 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ILiteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgmemo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents pgmemo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''specpic 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents specpic As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''iEditGridView_HiddenPanel 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents iEditGridView_HiddenPanel As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''fname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents fname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''fieldtype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents fieldtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''codeft 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''codedf 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents codedf As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''grouptype 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents grouptype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''memo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''iEditGridView_ParentRequest 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents iEditGridView_ParentRequest As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''UpdatePanel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''MasterGridView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents MasterGridView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''UpdatePanel2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''MasterFormView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents MasterFormView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''UpdatePanel3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''DetailGridView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents DetailGridView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''UpdatePanel4 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel4 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''DetailFormView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents DetailFormView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''UpdatePanel6 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel6 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ReportQueryView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ReportQueryView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''UpdatePanel7 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents UpdatePanel7 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ReportContentView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ReportContentView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''MasterGridQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents MasterGridQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MasterFormQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents MasterFormQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DetailGridQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents DetailGridQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DetailFormQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents DetailFormQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReportQueryQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ReportQueryQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReportContentQuery 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents ReportContentQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PostTag 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改 - 將欄位宣告從 Designer 檔案搬到程式碼後置項。
    '''</remarks>
    Protected WithEvents PostTag As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
