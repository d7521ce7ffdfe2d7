Partial Public Class favmenu

    '''<summary>
    '''MenuGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MenuGrid As Global.System.Web.UI.WebControls.Table
End Class
