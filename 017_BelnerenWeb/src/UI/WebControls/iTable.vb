Imports System.Web.UI.WebControls

Namespace UI.WebControls
    ''' <summary>
    ''' Layout table of the generated forms; adds nothing to Table.
    ''' </summary>
    Public Class iTable
        Inherits Table
    End Class

    ''' <summary>
    ''' Adds nothing to TableRow.
    ''' </summary>
    Public Class iTableRow
        Inherits TableRow
    End Class

    ''' <summary>
    ''' Adds nothing to TableCell.
    ''' </summary>
    Public Class iTableCell
        Inherits TableCell
    End Class
End Namespace
