' Lets the designer edit toolbar item collections, offering fifteen item types to create and
' allowing only one item to be selected at a time.
Imports System
Imports System.ComponentModel.Design
Imports System.Drawing.Design

Namespace UI.WebControls

    Public Class iToolBarItemsEditor
        Inherits CollectionEditor

        Public Sub New(ByVal tp As Type)
            MyBase.New(tp)
        End Sub

        Protected Overrides Function CreateNewItemTypes() As Type()
            ' The first type is what the Add button creates by default; the rest appear in its
            ' drop-down, in this order.
            Dim returnItems() As Type = {GetType(iToolBarItem), GetType(ItemNew), GetType(ItemSave), GetType(ItemDelete), _
                    GetType(ItemExport), GetType(ItemExecute), GetType(ItemQuery), GetType(ItemHelp), GetType(ItemClose), _
                    GetType(ItemPrint), GetType(ItemReturn), GetType(ItemMoveFirst), GetType(ItemMovePrevious), GetType(ItemMoveNext), GetType(ItemMoveLast)}
            Return returnItems
        End Function

        Protected Overrides Function CanSelectMultipleInstances() As Boolean
            Return False
        End Function
    End Class

End Namespace
