' Declares the read-write properties a toolbar item exposes: tag, title, size, postback, enabled
' and display flags, item type and color; the import supplies Unit for Width and Height.
Imports System.Web.UI.WebControls

Namespace UI.WebControls
Public Interface iToolbarItemInter

    Property Tag() As String               'Tag属性

    Property Title() As String          '标题

    Property Width() As Unit            '宽度

    Property Height() As Unit           '高度

    Property AutoPostBack() As Boolean  '是否导致页面回送

    Property Enabled() As Boolean       '是否有效

    Property IsDisplay() As Boolean     '是否显示

    Property ItemType() As ToolBarItemType 'ToolBarItem类型

    ''' <summary>
    ''' Fully qualified because only System.Web.UI.WebControls is imported here.
    ''' </summary>
    Property ForeColor() As system.Drawing.Color 'ToolBarItem颜色
End Interface


End Namespace
