Partial Public Class SysSetting1
    
    '''<summary>
    '''generate_batch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents generate_batch As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''btn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iBatchToolBar
    
    '''<summary>
    '''ConnectString control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ConnectString As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''DataBaseType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DataBaseType As Global.Belneren.Web.UI.WebControls.iDropDownList
    
    '''<summary>
    '''DefaultDeskTop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DefaultDeskTop As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''HelpUrl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HelpUrl As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''UseLanguage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UseLanguage As Global.Belneren.Web.UI.WebControls.iDropDownList
    
    '''<summary>
    '''CookiesTimeOut control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CookiesTimeOut As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric
    
    '''<summary>
    '''SingleUserLogin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SingleUserLogin As Global.Belneren.Web.UI.WebControls.iCheckBox
    
    '''<summary>
    '''GroupField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents GroupField As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''CompField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CompField As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''UserField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UserField As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''LongName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LongName As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''ShortName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ShortName As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''EIP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents EIP As Global.Belneren.Web.UI.WebControls.iTextBox
    
    '''<summary>
    '''Image1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    
    '''<summary>
    '''FileUpload1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FileUpload1 As Global.System.Web.UI.WebControls.FileUpload
    
    '''<summary>
    '''UpLoadBtn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpLoadBtn As Global.System.Web.UI.WebControls.Button
End Class
