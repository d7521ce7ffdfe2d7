' Defines the list of dropdown entries a toolbar item can carry, the entry type, and a type
' converter that lets a property grid show and edit an entry as a string. The collection skips
' re-adding the same instance, gives unnamed entries a default Text, and finds or removes entries
' by Value without regard to case. Reading by an out-of-range index returns Nothing, while reading
' by an unknown Value throws. The converter builds an entry from a string, using that string for
' both Text and Value, and displays an entry by its Text.
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Collections

Namespace UI.WebControls
    Public Class iToolBarDropDownCollection
        Inherits CollectionBase

        ''' <summary>
        ''' 添加子菜单到菜单
        ''' </summary>
        ''' <param name="_Item">菜单类</param>
        Public Sub Add(ByVal _Item As iToolBarDropDownItem)
            ' Contains compares by Object.Equals; the entry class does not override it, so only
            ' the same instance is skipped, and two separate entries with equal Values are both
            ' added.
            If Not List.Contains(_Item) Then
                If _Item.Text = "" Then
                    ' The default name uses the count before adding, so an unnamed entry added to
                    ' a list of two becomes "Item2".
                    _Item.Text = "Item" & List.Count.ToString
                End If
                List.Add(_Item)
            End If
        End Sub

        ''' <summary>
        ''' 添加子菜单到菜单
        ''' </summary>
        ''' <param name="itemIndex">子菜单位置</param>
        ''' <param name="_Item">子菜单项</param>
        Public Sub Add(ByVal itemIndex As Integer, ByVal _Item As iToolBarDropDownItem)
            ' This overload gives no default Text. An index below zero or above Count makes the
            ' underlying list throw ArgumentOutOfRangeException.
            If Not List.Contains(_Item) Then
                List.Insert(itemIndex, _Item)
            End If
        End Sub

        ''' <summary>
        ''' 删除菜单
        ''' </summary>
        ''' <param name="index">菜单位置</param>
        Public Sub Remove(ByVal index As Integer)
            ' Out-of-range indexes are silently ignored rather than raising an error.
            If index >= 0 And index < Count Then
                List.RemoveAt(index)
            End If
        End Sub

        ''' <summary>
        ''' 删除菜单
        ''' </summary>
        ''' <param name="_Item">子菜单项</param>
        Public Sub Remove(ByVal _Item As iToolBarDropDownItem)
            List.Remove(_Item)
        End Sub

        ''' <summary>
        ''' 删除菜单
        ''' </summary>
        ''' <param name="_Value">菜单值</param>
        Public Sub Remove(ByVal _Value As String)
            Dim Item As iToolBarDropDownItem
            For Each Item In List
                ' Values are compared after lower-casing, so "Save" matches "SAVE", and only the
                ' first match is removed.
                If LCase(Item.Value) = LCase(_Value) Then
                    Remove(Item)
                    ' Leaving at once after the removal matters because continuing the For Each
                    ' over a list that just changed would make the enumerator throw.
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' 获取菜单
        ''' </summary>
        ''' <param name="index">位置</param>
        Default Public ReadOnly Property Item(ByVal index As Integer) As iToolBarDropDownItem
            Get
                ' An out-of-range index yields Nothing, so callers must check for it.
                If index >= 0 And index < Count Then
                    Return CType(List.Item(index), iToolBarDropDownItem)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' 获取菜单
        ''' </summary>
        ''' <param name="_Value">菜单值</param>
        Default Public ReadOnly Property Item(ByVal _Value As String) As iToolBarDropDownItem
            Get
                Dim oItem As iToolBarDropDownItem
                For Each oItem In List
                    If LCase(oItem.Value) = LCase(_Value) Then
                        Return oItem
                    End If
                Next
                ' Unlike the index form, a Value that is not found throws instead of returning
                ' Nothing.
                Throw New Exception("This item of " & _Value & " hasn't found!")
            End Get
        End Property

        ''' <summary>
        ''' 查找菜单所在位置
        ''' </summary>
        ''' <param name="_Item">菜单类</param>
        Public Function IndexOf(ByVal _Item As iToolBarDropDownItem) As Integer
            Return List.IndexOf(_Item)
        End Function
    End Class

    ''' <summary>
    ''' The converter attribute makes designers and property grids show the entry as an expandable
    ''' object with a string summary.
    ''' </summary>
    <TypeConverter(GetType(iToolBarDropDownItemConverter))> _
    Public Class iToolBarDropDownItem
        Private _Title As String = ""
        Private _AutoPostBack As Boolean = False
        Private _Tag As String = ""
        Private _ItemType As DropDownItemType = DropDownItemType.Normal

        Sub New()

        End Sub

        ''' <summary>
        ''' Text and Value both take the same string. The converter relies on this form to turn
        ''' plain text into an entry.
        ''' </summary>
        Sub New(ByVal TextValue As String, Optional ByVal isAutoPostBack As Boolean = False)
            Text = TextValue
            Value = TextValue
            AutoPostBack = isAutoPostBack
        End Sub

        Sub New(ByVal iText As String, ByVal iValue As String, Optional ByVal isAutoPostBack As Boolean = False)
            Text = iText
            Value = iValue
            AutoPostBack = isAutoPostBack
        End Sub

        Public Property Text() As String
            Get
                Return _Title
            End Get
            Set(ByVal Value As String)
                _Title = Value
            End Set
        End Property

        Public Overridable Property AutoPostBack() As Boolean
            Get
                Return _AutoPostBack
            End Get
            Set(ByVal Value As Boolean)
                _AutoPostBack = Value
            End Set
        End Property

        ''' <summary>
        ''' 获取和设置菜单的值
        ''' </summary>
        Public Property Value() As String
            Get
                Return _Tag
            End Get
            Set(ByVal Value As String)
                _Tag = Value
            End Set
        End Property


        ''' <summary>
        ''' 获取和设置菜单的类型
        ''' </summary>
        Public Property ItemType() As DropDownItemType
            Get
                Return _ItemType
            End Get
            Set(ByVal Value As DropDownItemType)
                _ItemType = Value
            End Set
        End Property

    End Class

    Public Class iToolBarDropDownItemConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Strings are accepted as a source so the entry can be typed into a property grid.
        ''' </summary>
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            ' Nothing and the empty string both produce a blank entry with empty Text and Value.
            If value Is Nothing Then
                Return New iToolBarDropDownItem()
            End If
            If TypeOf value Is String Then
                Dim s As String = CType(value, String)
                If s.Length = 0 Then
                    Return New iToolBarDropDownItem()
                Else
                    ' A non-empty string s gives an entry with Text and Value both equal to s and
                    ' AutoPostBack off.
                    Return New iToolBarDropDownItem(s)
                End If
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            ' Any non-null value that is not an entry is rejected, whatever the destination type.
            If value IsNot Nothing Then
                If Not (TypeOf value Is iToolBarDropDownItem) Then
                    Throw New ArgumentException("Invalid iToolBarDropDownItem", "value")
                End If
            End If
            If destinationType Is GetType(String) Then
                If value Is Nothing Then
                    Return String.Empty
                Else
                    ' An entry with empty Text is displayed as "DropDownItem". Converting that
                    ' text back gives an entry whose Text and Value are "DropDownItem", not empty.
                    If CType(value, iToolBarDropDownItem).Text = "" Then
                        Return "DropDownItem"
                    End If

                    Return CType(value, iToolBarDropDownItem).Text
                End If
            End If
            ' Destination types other than String are handed to ExpandableObjectConverter.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
End Namespace
