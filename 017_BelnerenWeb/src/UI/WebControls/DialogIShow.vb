' Holds dialog parameters (a type, a header and a value), a collection of them, and a type
' converter that lets component-model tooling edit a parameter as a single string. The collection
' fills in a header when an added item has none. Its string lookups match on ParameterValue,
' ignoring case. The converter turns a string into a new parameter whose header is that string,
' and turns a parameter back into its header text.
Namespace UI.WebControls
'********************************************************************************************************
#Region "OBJECT iShowDialogParameter for DialogIShow"
    ''' <summary>
    ''' This attribute makes component-model tooling use iShowDialogParameterConverter for string
    ''' conversion and for expanding this object's properties.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(iShowDialogParameterConverter))> _
        Public Class iShowDialogParameter
        Private _iParameterType As iParameterType = iParameterType.Const
        ''' <summary>
        ''' An empty header is what Add and ConvertTo check for before substituting a default name.
        ''' </summary>
        Private _iParameterHeader As String = ""
        Private _iParameterValue As String = ""
        Public Property ParameterType() As iParameterType
            Get
                Return _iParameterType
            End Get
            Set(ByVal Value As iParameterType)
                _iParameterType = Value
            End Set
        End Property
        Public Property ParameterHeader() As String
            Get
                Return _iParameterHeader
            End Get
            Set(ByVal Value As String)
                _iParameterHeader = Value
            End Set
        End Property
        Public Property ParameterValue() As String
            Get
                Return _iParameterValue
            End Get
            Set(ByVal Value As String)
                _iParameterValue = Value
            End Set
        End Property
    End Class
#End Region
    '*********************************************************************
#Region "COLLECTION iShowDialogParameterCollection for DialogIShow"
    Public Class iShowDialogParameterCollection
        Inherits CollectionBase
        Public Sub Add(ByVal _Item As iShowDialogParameter)
            ' iShowDialogParameter does not override Equals, so Contains compares references:
            ' adding the same instance twice is silently ignored, but two distinct instances with
            ' equal fields are both kept.
            If Not Me.List.Contains(_Item) Then
                ' The number comes from Count before the add, so adding a header-less item to a
                ' collection of two names it "Parameter2".
                If _Item.ParameterHeader = "" Then _Item.ParameterHeader = "Parameter" + List.Count.ToString
                Me.List.Add(_Item)
            End If
        End Sub
        Public Sub Remove(ByVal index As Integer)
            ' An out-of-range index is ignored rather than raising an error.
            If index >= 0 And index < Me.Count Then
                Me.List.RemoveAt(index)
            End If
        End Sub
        Public Sub Remove(ByVal _Item As iShowDialogParameter)
            Me.List.Remove(_Item)
        End Sub
        ''' <summary>
        ''' Removes only the first parameter whose value matches, ignoring case; returning straight
        ''' after Remove also stops the For Each from going on over a list it just changed.
        ''' </summary>
        Public Sub Remove(ByVal _Value As String)
            For Each Item As iShowDialogParameter In Me.List
                If LCase(Item.ParameterValue) = LCase(_Value) Then
                    Remove(Item)
                    Return
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns Nothing for an out-of-range index, whereas the string indexer throws when
        ''' nothing is found.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As iShowDialogParameter
            Get
                If index >= 0 And index < Me.Count Then
                    Return CType(Me.List.Item(index), iShowDialogParameter)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Matches on ParameterValue, not ParameterHeader, ignoring case; the first match wins.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal _Value As String) As iShowDialogParameter
            Get
                For Each Param As iShowDialogParameter In Me.List
                    If LCase(Param.ParameterValue) = LCase(_Value) Then
                        Return Param
                    End If
                Next
                Throw New Exception("This Parameter of " & _Value & " hasn't found!")
            End Get
        End Property
        ''' <summary>
        ''' Returns -1 when the instance is not in the list, comparing by reference.
        ''' </summary>
        Public Function IndexOf(ByVal _Item As iShowDialogParameter) As Integer
            Return Me.List.IndexOf(_Item)
        End Function
    End Class
#End Region
    '*********************************************************************
    Public Class iShowDialogParameterConverter
        Inherits System.ComponentModel.ExpandableObjectConverter
        Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            ' String is the only source type added on top of what the base converter accepts.
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function
        ''' <summary>
        ''' Nothing and the empty string both yield a default parameter; any other string sets only
        ''' the header, so "Id" gives header "Id" with an empty value and the default type.
        ''' </summary>
        Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If value Is Nothing Then
                Return New iShowDialogParameter
            ElseIf TypeOf value Is String Then
                Dim s As String = CType(value, String)
                If s.Length = 0 Then
                    Return New iShowDialogParameter
                Else
                    Dim p As New iShowDialogParameter
                    p.ParameterHeader = s
                    Return p
                End If
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
        Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            ' Any non-null value that is not a parameter is rejected before any destination type
            ' is considered.
            If value IsNot Nothing Then
                If Not TypeOf value Is iShowDialogParameter Then
                    Throw New System.ArgumentException("Invalid iShowDialogParameter", "value")
                End If
            End If
            If destinationType Is GetType(String) Then
                If value Is Nothing Then
                    Return String.Empty
                ElseIf CType(value, iShowDialogParameter).ParameterHeader = "" Then
                    Return "Parameter"
                Else
                    Return CType(value, iShowDialogParameter).ParameterHeader
                End If
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
    '*********************************************************************
End Namespace
