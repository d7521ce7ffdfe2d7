' Builds the design-time preview markup for an iSelectForm. Initialize stores a typed reference to
' the component, and GetDesignTimeHtml creates text boxes styled from it through SetProperty, adds
' the image given by ImageUrl, and renders all of them in a one-cell table. It creates one box for
' every display type and adds a second box only for TextAndValue. Initialize must run before
' GetDesignTimeHtml.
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

    Public Class iSelectFormDesigner
        Inherits ControlDesigner


        Public Sub Initialize1()
        End Sub

        Private _iSelectForm As iSelectForm

        Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
            _iSelectForm = CType(component, iSelectForm)
            MyBase.Initialize(component)
        End Sub

        Public Overrides Function GetDesignTimeHtml() As String

            Dim sw As New StringWriter
            Dim w As New HtmlTextWriter(sw)
            Dim t As New TextBox
            ' SetProperty copies the full control width, so the fixed 100 px width must be set
            ' after it.
            SetProperty(t)
            t.Width = Unit.Pixel(100)
            Dim c As New TableCell
            c.Controls.Add(t)
            If _iSelectForm.DisplayType = iDisplayType.TextAndValue Then
                ' Reusing the variable does not remove the first box, which the cell already
                ' holds; the new box is added as a second child.
                t = New TextBox
                SetProperty(t)
                ' The second box gets the control width minus the first box's 100 px, for example
                ' Width 300 gives 200 px, with a 100 px floor when the width is 100 or less.
                If _iSelectForm.Width.Value > 100 Then
                    t.Width = Unit.Pixel(CInt(_iSelectForm.Width.Value - 100))
                Else
                    t.Width = Unit.Pixel(100)
                End If
                c.Controls.Add(t)
            End If

            Dim i As New Image
            i.ImageUrl = _iSelectForm.ImageUrl
            i.ImageAlign = ImageAlign.Top
            i.BorderWidth = Unit.Pixel(0)
            ' The image is added last so it renders to the right of every box, and turning
            ' wrapping off keeps them on one line.
            c.Controls.Add(i)
            c.Wrap = False
            Dim r As New TableRow
            r.Cells.Add(c)
            Dim q As New Table
            q.CellPadding = 0
            q.CellSpacing = 0
            q.Rows.Add(r)

            q.RenderControl(w)
            Return sw.ToString

        End Function

        ''' <summary>
        ''' Copies the text, size, font, tab order, tooltip, colours and border of the stored
        ''' iSelectForm onto a preview box, and the callers then override the width.
        ''' </summary>
        Private Sub SetProperty(ByVal box As TextBox)

            box.Text = _iSelectForm.iValue
            box.Width = _iSelectForm.Width
            box.Height = _iSelectForm.Height
            box.ForeColor = _iSelectForm.ForeColor
            box.Font.Bold = _iSelectForm.Font.Bold
            box.Font.Size = _iSelectForm.Font.Size
            box.Font.Name = _iSelectForm.Font.Name
            box.Font.Names = _iSelectForm.Font.Names
            box.Font.Italic = _iSelectForm.Font.Italic
            box.Font.Overline = _iSelectForm.Font.Overline
            box.Font.Underline = _iSelectForm.Font.Underline

            box.TabIndex = _iSelectForm.TabIndex
            box.ToolTip = _iSelectForm.ToolTip

            box.BackColor = _iSelectForm.BackColor
            box.BorderWidth = _iSelectForm.BorderWidth
            box.BorderStyle = _iSelectForm.BorderStyle
            box.BorderColor = _iSelectForm.BorderColor

        End Sub

    End Class

End Namespace
