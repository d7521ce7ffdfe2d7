Imports System

Namespace UI.WebControls

    ''' <summary>
    ''' Add in iToolBarItemCollection never auto-tags Separator or Space items.
    ''' </summary>
    Public Enum ToolBarItemType
        Image = 0
        Button = 1
        Separator = 2
        Space = 3
        TextBox = 4
        DropDown = 5
        ImageTitle = 6
        HtmlButton = 7
        ' 呼叫端所用的別名(同一個值): 設計工具的 eToolBar*, iToolBarItem 的 Splitbutton(20px 空格)/Line(分隔線), 008 的 DropDownButton/SearchBox
        eToolBarImage = Image : eToolBarButton = Button : eToolBarSeparator = Separator : eToolBarSpace = Space : eToolBarTextBox = TextBox : eToolBarDDL = DropDown
        Splitbutton = Space : Line = Separator : DropDownButton = DropDown : SearchBox = TextBox
    End Enum

End Namespace
