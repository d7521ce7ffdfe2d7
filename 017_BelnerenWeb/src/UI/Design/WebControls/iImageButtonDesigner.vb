' Previews an iImageButton as a plain ImageButton that carries only its ImageUrl, reading the
' component through the base designer's Component property on each call.
Imports System
Imports System.Web.UI
Imports System.Web.UI.Design
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports System.IO

Imports Belneren.Web.UI.WebControls.Design
Imports Belneren.Web.UI.WebControls

Namespace UI.Design.WebControls

    Public Class iImageButtonDesigner
        Inherits ControlDesigner

        Public Overrides Function GetDesignTimeHtml() As String

            Dim c As iImageButton = CType(Component, iImageButton)
            ' Visual Basic string comparison treats Nothing as equal to "", so a null ImageUrl
            ' also falls through to the designer's empty placeholder.
            If c.ImageUrl <> "" Then

                Dim sw As New StringWriter
                Dim w As New HtmlTextWriter(sw)
                Dim i As New ImageButton
                i.ImageUrl = c.ImageUrl
                i.RenderControl(w)
                Return sw.ToString
            Else
                Return GetEmptyDesignTimeHtml()
            End If

        End Function

    End Class

End Namespace
