Imports System
Imports System.Collections

Namespace UI.WebControls

    ''' <summary>
    ''' Toolbar items kept without duplicates. Tag lookups ignore case, and the first item with a
    ''' matching tag wins.
    ''' </summary>
    Public Class iToolBarItemCollection
        Inherits CollectionBase
        ' **************************************************************************
        ' Description: Creates a new item in the list
        ' Arguments:   _Item - Reference to new object
        ' Returns:     Nothing
        ' **************************************************************************

        Public Sub Add(ByVal _Item As iToolBarItem)
            ' Adding an item that is already in the list is ignored silently.
            If Not List.Contains(_Item) Then
                ' And does not short-circuit, so every test runs. In VB a Nothing tag also
                ' compares equal to "", so it is treated as untagged.
                If _Item.Tag = "" And Not (_Item.ItemType = ToolBarItemType.Space) And Not (_Item.ItemType = ToolBarItemType.Separator) Then
                    ' The number starts at the count before adding and rises past any tag already in
                    ' use, so the third item added untagged normally gets "ToolBarItem2".
                    Dim tagNumber As Integer = List.Count
                    While HasTag("ToolBarItem" + tagNumber.ToString)
                        tagNumber += 1
                    End While
                    _Item.Tag = "ToolBarItem" + tagNumber.ToString
                End If
                List.Add(_Item)
            End If
        End Sub

        ' **************************************************************************
        ' Description: Inserts a new element into the list
        ' Arguments:   itemIndex - the position where to insert the new element
        '              _Item - Reference to new object
        ' Returns:     Nothing
        ' **************************************************************************

        Public Sub Insert(ByVal itemIndex As Integer, ByVal _Item As iToolBarItem)
            ' Unlike Add, Insert never assigns a tag. Duplicates are skipped, and an index outside
            ' 0..Count throws.
            If Not List.Contains(_Item) Then
                List.Insert(itemIndex, _Item)
            End If
        End Sub

        ' **************************************************************************
        ' Description: Removed an element from the list
        ' Arguments:   index - the index to remove from
        ' Returns:     Nothing
        ' **************************************************************************

        Public Sub Remove(ByVal index As Integer)
            ' Check to see if there is a valid index to remove at
            If index >= 0 And index < Count Then
                ' Index appears to be good, remove it.
                List.RemoveAt(index)
            End If
        End Sub

        ' **************************************************************************
        ' Description: Removed an element from the list
        ' Arguments:   _Item - Reference to new object to be deleted
        ' Returns:     Nothing
        ' **************************************************************************

        Public Sub Remove(ByVal _Item As iToolBarItem)
            List.Remove(_Item)
        End Sub

        ''' <summary>
        ''' Only the first item whose tag matches, ignoring case, is removed.
        ''' </summary>
        Public Sub Remove(ByVal _Tag As String)
            For Each tempItem As iToolBarItem In List
                If LCase(tempItem.Tag) = LCase(_Tag) Then
                    ' Leaving straight after the removal is required. Going on with For Each over
                    ' a list that has just changed would throw.
                    Remove(tempItem)
                    Exit Sub
                End If
            Next
        End Sub

        ' **************************************************************************
        ' Description: Returns a reference to a list element
        ' Arguments:   index - the index to retrieve
        ' Returns:     iToolBarItem
        ' **************************************************************************

        Default Public ReadOnly Property Item(ByVal index As Integer) As iToolBarItem
            Get
                ' See if the index is good
                If index >= 0 And index < Count Then
                    ' Index checked out, retrun the reference
                    Return CType(List(index), iToolBarItem)
                Else
                    ' An index out of range gives Nothing rather than an exception, so callers
                    ' must check for it.
                    Return Nothing
                End If
            End Get
        End Property

        ' **************************************************************************
        ' Description: Returns a reference to a list element
        ' Arguments:   _Tag - the tag of the element to retrieve
        ' Returns:     iToolBarItem
        ' **************************************************************************
        Default Public ReadOnly Property Item(ByVal _Tag As String) As iToolBarItem
            Get
                ' If two items share a tag, only the first one in list order can be reached.
                For Each tempItem As iToolBarItem In List
                    If LCase(tempItem.Tag) = LCase(_Tag) Then
                        Return tempItem
                    End If
                Next
                ' Unlike the integer indexer, a tag that is not found throws.
                Throw New Exception("This item of " + _Tag + " hasn't found!")
            End Get
        End Property

        Function IndexOf(ByVal _Item As iToolBarItem) As Integer
            ' Returns -1 when the item is not in the list.
            Return List.IndexOf(_Item)
        End Function

        Private Function HasTag(ByVal _Tag As String) As Boolean
            For Each tempItem As iToolBarItem In List
                If LCase(tempItem.Tag) = LCase(_Tag) Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
