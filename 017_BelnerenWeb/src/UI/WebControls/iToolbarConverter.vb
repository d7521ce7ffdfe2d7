Imports System.ComponentModel

Namespace UI.WebControls

    ''' <summary>
    ''' 屬性視窗中以文字顯示工具列按鈕並可展開(同 iToolBarDropDownItemConverter)
    ''' </summary>
    Public Class iToolbarConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Reporting String as a supported target lets the property grid show an item as one line
        ''' of text, while the expandable base still lists its sub-properties.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            ' Only iToolBarItem values are turned into text here; any other value or target type
            ' goes to the base converter.
            If destinationType Is GetType(String) AndAlso TypeOf value Is iToolBarItem Then
                ' 顯示 Tag, 沒有 Tag 時顯示型別名稱
                If CType(value, iToolBarItem).Tag = "" Then
                    ' VB string comparison treats a Nothing Tag as equal to "", so both an empty
                    ' and a missing Tag show the runtime type name.
                    Return value.GetType.Name
                End If
                Return CType(value, iToolBarItem).Tag
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

End Namespace
