' Defines sixteen fixed toolbar buttons, each a subclass of iToolBarItem whose identity is set in
' code rather than taken from markup or designer input. Every class overrides the same six
' properties in the same way. Tag returns a constant. Title looks up display text through
' iMessage.GetString with a "btn_" key. The three image URLs are built from imagePath, the prefix
' "but-", the Tag value and a state suffix, and because those getters read Tag through the
' overridable property, the Tag string alone decides which image files a button uses. Each
' constructor fixes the width at 45, ItemType always reports Image, and every setter hands its
' value to the base class, where these getters never read it back.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls

#Region " Price "
    ''' <summary>
    ''' 關閉
    ''' </summary>
    Public Class ItemClose
        Inherits iToolBarItem

        ''' <summary>
        ''' The base constructor runs first, so the width set on the next line replaces any width
        ''' the base left. New Unit(45) with an integer gives a 45-pixel width, and every button in
        ''' this region uses the same figure, so changing it in one class alone makes that button a
        ''' different size from the rest.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag is the value the rest of the class builds on. With "Close" the image getters yield
        ''' imagePath &amp; "but-Close.gif", "but-Close-d.gif" and "but-Close-e.gif". The setter
        ''' passes the value to the base, but this getter never reads it back, so assigning Tag does
        ''' not change what this property returns.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Close"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' The caption is fetched on every read through iMessage.GetString with key "btn_Close", so
        ''' each access reflects what that lookup returns at that moment. A value given to the
        ''' setter is kept only in the base, and this getter ignores it.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Close")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        ''' <summary>
        ''' Normal-state image: imagePath, then "but-", then Tag, then ".gif". Tag is read through
        ''' the overridable property instead of a repeated literal, so a class deriving from this
        ''' one that overrides Tag automatically gets matching image names.
        ''' </summary>
        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Pressed-state image, the same name with "-d" before the extension, for example
        ''' "but-Close-d.gif".
        ''' </summary>
        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Disabled-state image with "-e" before the extension. The three names differ only in that
        ''' suffix, so adding a new button means supplying three files named after its tag.
        ''' </summary>
        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Browsable(False) hides ItemType from the designer's property grid. The getter always
        ''' returns ToolBarItemType.Image, and a value assigned through the setter reaches the base
        ''' but is never returned here.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 刪除
    ''' </summary>
    Public Class ItemDelete
        Inherits iToolBarItem

        ''' <summary>
        ''' Same 45-pixel width as every other button, applied after the base constructor so it is
        ''' not overwritten by base defaults.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' The tag is "Del", not the class name, so the images resolve to "but-Del.gif",
        ''' "but-Del-d.gif" and "but-Del-e.gif" under imagePath. Renaming the class changes none of
        ''' these names.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Del"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Display text comes from key "btn_Del". It shares its suffix with the tag, but the two
        ''' are separate literals, so changing one does not change the other.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Del")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed to Image and hidden from the designer, so the property grid cannot switch this
        ''' button to another item type.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 執行
    ''' </summary>
    Public Class ItemExecute
        Inherits iToolBarItem

        ''' <summary>
        ''' Width fixed at 45 pixels, matching the rest of the toolbar.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Execute" drives the image names "but-Execute.gif", "but-Execute-d.gif" and
        ''' "but-Execute-e.gif", while the caption below uses a different word.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Execute"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' The lookup key is "btn_Run", not "btn_Execute". The caption key and the image names come
        ''' from different literals, so the key cannot be derived from the tag for this button.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Run")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image and not shown in the designer, the same as the other buttons.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 匯出
    ''' </summary>
    Public Class ItemExport
        Inherits iToolBarItem

        ''' <summary>
        ''' Width set to 45 pixels after the base constructor has run.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' "Export" yields "but-Export.gif" for the normal state, with "-d" and "-e" variants for
        ''' the pressed and disabled states.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Export"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Key "btn_Export". The text is resolved on every read rather than cached in a field, so
        ''' each access returns whatever iMessage currently gives for that key.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Export")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Reports Image regardless of anything assigned through the setter.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 說明
    ''' </summary>
    Public Class ItemHelp
        Inherits iToolBarItem

        ''' <summary>
        ''' Same fixed width as the other buttons.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Help" yields imagePath &amp; "but-Help.gif", plus "but-Help-d.gif" and
        ''' "but-Help-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Help"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Help", looked up on each read.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Help")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid and always reported as Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 首頁
    ''' </summary>
    Public Class ItemMoveFirst
        Inherits iToolBarItem

        ''' <summary>
        ''' The width is set explicitly here, as in each class, rather than inherited from a shared
        ''' constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' The tag is "First", shorter than the class name, so the files are "but-First.gif",
        ''' "but-First-d.gif" and "but-First-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "First"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_First". The tag and the key match after the "btn_" prefix, but each is
        ''' written out separately.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_First")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image, and not editable in the designer.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 查詢
    ''' </summary>
    Public Class ItemMoveGo
        Inherits iToolBarItem

        ''' <summary>
        ''' Fixed width of 45 pixels.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Go" gives "but-Go.gif", "but-Go-d.gif" and "but-Go-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Go"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Go". This differs from ItemQuery's "btn_Query", even though both
        ''' classes carry the same summary text, so the two buttons get separate captions and
        ''' separate image files.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Go")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Item type pinned to Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 末頁
    ''' </summary>
    Public Class ItemMoveLast
        Inherits iToolBarItem

        ''' <summary>
        ''' Same width as the neighbouring navigation buttons.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Last" gives "but-Last.gif" with "-d" and "-e" variants.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Last"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Last".
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Last")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image, and hidden from the designer.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 下頁
    ''' </summary>
    Public Class ItemMoveNext
        Inherits iToolBarItem

        ''' <summary>
        ''' Width of 45 pixels, set after the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Next" gives "but-Next.gif", "but-Next-d.gif" and "but-Next-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Next"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Next".
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Next")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Reports Image, and the setter's value is ignored by this getter.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 前頁
    ''' </summary>
    Public Class ItemMovePrevious
        Inherits iToolBarItem

        ''' <summary>
        ''' Fixed 45-pixel width.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' The tag is the short form "Pre", not "Previous", so the images are "but-Pre.gif",
        ''' "but-Pre-d.gif" and "but-Pre-e.gif". Any file named with the full word would not be
        ''' picked up.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Pre"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Pre", using the same short form as the tag.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Pre")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Image type, hidden from the property grid.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 新增
    ''' </summary>
    Public Class ItemNew
        Inherits iToolBarItem

        ''' <summary>
        ''' Width 45 pixels, like every button here.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "New" gives "but-New.gif" with its "-d" and "-e" variants.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "New"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_New".
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_New")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 列印
    ''' </summary>
    Public Class ItemPrint
        Inherits iToolBarItem

        ''' <summary>
        ''' Same fixed width.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Print" gives "but-Print.gif", "but-Print-d.gif" and "but-Print-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Print"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Print", resolved on each read.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Print")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Item type fixed at Image and not shown in the designer.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 查詢
    ''' </summary>
    Public Class ItemQuery
        Inherits iToolBarItem

        ''' <summary>
        ''' Fixed 45-pixel width.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Query" gives "but-Query.gif" with "-d" and "-e" variants. These are separate from
        ''' the "Go" files used by ItemMoveGo.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Query"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Query".
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Query")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 返回
    ''' </summary>
    Public Class ItemReturn
        Inherits iToolBarItem

        ''' <summary>
        ''' Width set to 45 pixels after the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Return" gives "but-Return.gif", "but-Return-d.gif" and "but-Return-e.gif".
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Return"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Return".
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Return")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Pinned to Image and hidden from the property grid.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 存檔
    ''' </summary>
    Public Class ItemSave
        Inherits iToolBarItem

        ''' <summary>
        ''' Same width as the rest of the toolbar.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' Tag "Save" gives "but-Save.gif" with "-d" and "-e" variants.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "Save"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_Save", looked up on each access.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_Save")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Always Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 設定
    ''' </summary>
    Public Class ItemSetting
        Inherits iToolBarItem

        ''' <summary>
        ''' Fixed 45-pixel width.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Style.Width = New Unit(45)
        End Sub

        ''' <summary>
        ''' The tag is the upper-case "SET". Concatenation keeps the case, so the names are
        ''' "but-SET.gif", "but-SET-d.gif" and "but-SET-e.gif", unlike the mixed-case tags of the
        ''' other buttons.
        ''' </summary>
        Public Overrides Property Tag() As String
            Get
                Return "SET"
            End Get
            Set(ByVal value As String)
                MyBase.Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Caption key "btn_SET", upper case to match the tag.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return iMessage.GetString("btn_SET")
            End Get
            Set(ByVal value As String)
                MyBase.Title = value
            End Set
        End Property

        Public Overrides Property BackImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & ".gif"
            End Get
            Set(ByVal value As String)
                MyBase.BackImageUrl = value
            End Set
        End Property

        Public Overrides Property DownImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-d.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DownImageUrl = value
            End Set
        End Property

        Public Overrides Property DisabledImageUrl() As String
            Get
                Return imagePath & "but-" & Tag & "-e.gif"
            End Get
            Set(ByVal value As String)
                MyBase.DisabledImageUrl = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the designer. A value assigned here reaches the base, yet the getter still
        ''' reports Image.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ItemType() As ToolBarItemType
            Get
                Return ToolBarItemType.Image
            End Get
            Set(ByVal Value As ToolBarItemType)
                MyBase.ItemType = Value
            End Set
        End Property

    End Class

#End Region

End Namespace
