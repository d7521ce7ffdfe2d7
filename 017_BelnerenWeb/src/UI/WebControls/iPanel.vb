Imports System.Web.UI.WebControls

Namespace UI.WebControls
    ''' <summary>
    ''' The DataContainer that the toolbars and data processes walk: its controls whose IDs equal
    ''' column names carry the record. It is no naming container, so FindControl(column) reaches
    ''' controls in nested tables and the inputs keep their plain ids on the client.
    ''' </summary>
    Public Class iPanel
        Inherits Panel

        ''' <summary>
        ''' Reads the first row of the reader into the iWebControls named like its columns; a null
        ''' column gives "". Columns without a control are skipped; no row leaves the controls as
        ''' they are.
        ''' </summary>
        Public Sub SelectRecord(ByVal dr As IDataReader)
            If Not dr.Read() Then Return
            For i As Integer = 0 To dr.FieldCount - 1
                Dim ctl As iWebControl = TryCast(FindControl(dr.GetName(i)), iWebControl)
                If Not ctl Is Nothing Then
                    If dr.IsDBNull(i) Then
                        ctl.iValue = ""
                    Else
                        ctl.iValue = CStr(dr.GetValue(i))
                    End If
                End If
            Next
        End Sub
    End Class
End Namespace
