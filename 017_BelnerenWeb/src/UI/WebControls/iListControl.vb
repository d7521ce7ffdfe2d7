' Declares iListItem and iListControl as empty subclasses of TableCell and ListControl.
Imports System.Web.UI.WebControls
Namespace UI.WebControls
    Public Class iListItem
        Inherits TableCell
    End Class

    Public Class iListControl
        Inherits ListControl
    End Class
End Namespace
