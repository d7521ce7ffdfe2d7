' Eight toolbar item kinds, numbered 0 to 7; untagged Space and Separator items get no automatic
' tag.
Imports System

Namespace UI.WebControls

    Public Enum ToolBarItemType
        Image = 0
        Button = 1
        Separator = 2
        Space = 3
        TextBox = 4
        DropDown = 5
        ImageTitle = 6
        HtmlButton = 7
    End Enum

End Namespace
