' Builds image toolbar items whose three state images all come from one tag, and builds a header
' cell that shows the program ID and the user. The shorter GetImageButton overloads all delegate
' to the full one. They fill in an empty title, enabled state and no auto postback. None of them
' passes IsDisplay, so it stays at its default of True.
Imports Belneren.Web.Utility

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace UI.WebControls
Public Class ButtonClass
    Public Shared Function GetImageButton(ByVal Owner As iToolBar, ByVal Tag As String, ByVal Title As String, ByVal Enabled As Boolean, ByVal AutoPostBack As Boolean, Optional ByVal IsDisplay As Boolean = True) As iToolBarItem
        Dim objItem As iToolBarItem
        objItem = New iToolBarItem

        objItem.ItemType = ToolBarItemType.Image
        objItem.Tag = Owner.ID & "_" & Tag
        objItem.Tag = Tag
        objItem.Title = Title
        objItem.Enabled = Enabled
        objItem.AutoPostBack = AutoPostBack

        ' The image paths are relative and share one pattern: for Tag "save" the normal image is
        ' but-save.gif, the pressed image is but-save-d.gif and the disabled image is
        ' but-save-e.gif, so each tag needs all three files.
        objItem.BackImageUrl = "../common/images/sub2/but-" & Tag & ".gif"
        objItem.DownImageUrl = "../common/images/sub2/but-" & Tag & "-d.gif"
        objItem.DisabledImageUrl = "../common/images/sub2/but-" & Tag & "-e.gif"

        objItem.IsDisplay = IsDisplay
        ' Every item gets the same fixed 72 by 36 pixel size, whatever its title.
        objItem.Width = Unit.Pixel(72)
        objItem.Height = Unit.Pixel(36)

        Return objItem
    End Function

    Public Shared Function GetImageButton(ByVal Owner As iToolBar, ByVal Tag As String) As iToolBarItem
        Return GetImageButton(Owner, Tag, "", True, False)
    End Function

    Public Shared Function GetImageButton(ByVal Owner As iToolBar, ByVal Tag As String, ByVal Title As String) As iToolBarItem
        Return GetImageButton(Owner, Tag, Title, True, False)
    End Function

    Public Shared Function GetImageButton(ByVal Owner As iToolBar, ByVal Tag As String, ByVal Title As String, ByVal Enabled As Boolean) As iToolBarItem
        Return GetImageButton(Owner, Tag, Title, Enabled, False)
    End Function
    Public Shared Function GetSession(ByVal ProgramID As String, ByVal Userid As String, ByVal ToolBar As iToolBar) As TableCell
        Dim objCell As New TableCell

        objCell.Wrap = False
        ' ProgramID must not be Nothing because ToUpper is called on it. The labels come from
        ' message keys, the ID is upper-cased (for example "ab12" shows as AB12), and the two
        ' fields are separated by two non-breaking spaces.
        objCell.Text = iMessage.GetString("gen010104_pgid") + ":" + ProgramID.ToUpper + "&nbsp;&nbsp;" + iMessage.GetString("pop_userid") + ":" + Userid
        Return objCell
    End Function

End Class
End Namespace
