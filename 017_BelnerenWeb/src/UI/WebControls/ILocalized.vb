' Contract for a read-write String Key and a Boolean Colon property.
Imports System

Namespace UI.WebControls

    Public Interface ILocalized
        Property Key() As String
        Property Colon() As Boolean
    End Interface
End Namespace
