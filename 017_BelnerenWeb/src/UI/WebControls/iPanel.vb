Imports System.Web.UI.WebControls

Namespace UI.WebControls
    ''' <summary>
    ''' The DataContainer that the toolbars and data processes walk: its controls whose IDs equal
    ''' column names carry the record.
    ''' </summary>
    Public Class iPanel
        Inherits Panel
    End Class
End Namespace
