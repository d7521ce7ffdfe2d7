' Design-time collection editor that offers iBoundField and TemplateField as the column kinds a
' designer can add.
Option Strict On
Option Explicit On 

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel.Design
Namespace UI.WebControls
Public Class iColumnsEditor
    Inherits CollectionEditor

    Public Sub New(ByVal tp As Type)
        MyBase.New(tp)
    End Sub
    Protected Overrides Function CreateNewItemTypes() As Type()
        Dim types As Type()
        ' New Type(1) creates a two-element array, one element per offered column kind.
        types = New Type(1) {GetType(iBoundField), GetType(TemplateField)}
        Return types
    End Function
    Protected Overrides Function CreateCollectionItemType() As Type
        Return MyBase.CreateCollectionItemType
    End Function
End Class
End Namespace
