' Loads manifest resources embedded in the assembly that defines the Core type, by their full
' resource name, as an Icon or a Bitmap, returning Nothing when no resource has that name.
Imports System.IO
Imports System.Drawing

Namespace UI.WebControls

    ''' <exclude />
    Public Class Core

        Public Shared Function LoadIcon(ByVal iconName As String) As Icon
            Dim stream As Stream = System.Type.GetType("Belneren.Web.UI.WebControls.Core").Assembly.GetManifestResourceStream(iconName)
            Dim icon As Icon = Nothing
            If stream IsNot Nothing Then
                icon = New Icon(stream)
                stream.Close()
            End If
            Return icon
        End Function

        Public Shared Function LoadBmp(ByVal iconName As String) As Bitmap
            Dim stream As Stream = System.Type.GetType("Belneren.Web.UI.WebControls.Core").Assembly.GetManifestResourceStream(iconName)
            Dim bmp As Bitmap = Nothing
            If stream IsNot Nothing Then
                ' GDI+ needs a Bitmap's source stream open for the Bitmap's lifetime, so the
                ' resource is copied into memory first, which lets the resource stream be closed
                ' below.
                Dim buffered As New MemoryStream()
                stream.CopyTo(buffered)
                buffered.Position = 0
                bmp = New Bitmap(buffered)
                stream.Close()
            End If
            Return bmp
        End Function
    End Class
End Namespace
