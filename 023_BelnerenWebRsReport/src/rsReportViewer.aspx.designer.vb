Option Strict On
Option Explicit On


Partial Public Class rsReportViewer

    '''<summary>
    '''inc010303a control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inc010303a As Global.System.Web.UI.HtmlControls.HtmlForm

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
