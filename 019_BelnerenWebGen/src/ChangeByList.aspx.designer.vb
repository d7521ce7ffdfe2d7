Partial Public Class ChangeByList

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''grid1 control.
    '''</summary>
    Protected WithEvents grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
