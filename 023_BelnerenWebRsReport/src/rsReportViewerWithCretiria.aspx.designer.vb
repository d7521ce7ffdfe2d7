Option Strict On
Option Explicit On


Partial Public Class rsReportViewerWithCretiria
    
    '''<summary>
    '''inc010306 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inc010306 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''InputTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents InputTable As Global.System.Web.UI.WebControls.Table
    
    '''<summary>
    '''btnquery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnquery As Global.Belneren.Web.UI.WebControls.iImageButton
    
    '''<summary>
    '''btnprt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnprt As Global.Belneren.Web.UI.WebControls.iImageButton
End Class
