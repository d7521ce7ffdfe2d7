Partial Public Class mainmenu

    '''<summary>
    '''menuPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents menuPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''msgGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msgGrid As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''tbmainmenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbmainmenu As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''fav1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fav1 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''fav2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fav2 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''fav3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fav3 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''fav4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fav4 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''MenuGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MenuGrid As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''fav5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fav5 As Global.System.Web.UI.HtmlControls.HtmlTableCell
End Class
