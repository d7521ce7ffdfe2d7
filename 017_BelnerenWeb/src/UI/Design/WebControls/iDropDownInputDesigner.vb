' Builds the design-time preview markup for an iDropDownInput. Initialize keeps a typed reference
' to the component, and GetDesignTimeHtml builds a throwaway one-cell table holding two text boxes
' and an image, styles the boxes from that reference through SetProperty, and renders the table to
' a string. Initialize must run before GetDesignTimeHtml, because the preview reads only the
' stored field.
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

    Public Class iDropDownInputDesigner
        Inherits ControlDesigner

        Public Sub Initialize1()
        End Sub

        Private _iDropDownInput As iDropDownInput

        Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
            ' The cast throws if the designer is attached to any other component type, so this
            ' designer can only serve iDropDownInput.
            _iDropDownInput = CType(component, iDropDownInput)
            MyBase.Initialize(component)
        End Sub

        Public Overrides Function GetDesignTimeHtml() As String

            Dim sw As New StringWriter
            Dim w As New HtmlTextWriter(sw)
            Dim tu As New TextBox
            Dim ti As New TextBox
            ' SetProperty copies the control's full width into both boxes, so the width overrides
            ' below must come after it or they would be overwritten.
            SetProperty(tu)
            SetProperty(ti)
            tu.Width = Unit.Pixel(100)
            ' The second box takes whatever width is left after the fixed 100 px first box, for
            ' example Width 250 gives 150 px; at 100 or less it falls back to 100 px.
            If _iDropDownInput.Width.Value > 100 Then
                ti.Width = Unit.Pixel(CInt(_iDropDownInput.Width.Value - 100))
            Else
                ti.Width = Unit.Pixel(100)
            End If
            ' An invisible ASP.NET control renders no markup, so the second box appears in the
            ' preview only for the TextAndValue display type.
            ti.Visible = False
            If _iDropDownInput.DisplayType = iDisplayType.TextAndValue Then ti.Visible = True

            Dim im As New Image
            im.ImageUrl = _iDropDownInput.ImageUrl
            im.ImageAlign = ImageAlign.Top
            im.BorderWidth = Unit.Pixel(0)
            Dim tc As New TableCell
            tc.Controls.Add(tu)
            tc.Controls.Add(ti)
            tc.Controls.Add(im)
            ' Turning wrapping off keeps both boxes and the image on one line, however narrow the
            ' designer surface is.
            tc.Wrap = False
            Dim tr As New TableRow
            tr.Cells.Add(tc)
            Dim t As New Table
            t.CellPadding = 0
            t.CellSpacing = 0
            t.Rows.Add(tr)

            t.RenderControl(w)
            Return sw.ToString

        End Function

        Private Sub SetProperty(ByVal box As TextBox)

            box.Text = _iDropDownInput.iValue
            box.Width = _iDropDownInput.Width
            box.Height = _iDropDownInput.Height
            box.ForeColor = _iDropDownInput.ForeColor
            box.Font.Bold = _iDropDownInput.Font.Bold
            box.Font.Size = _iDropDownInput.Font.Size
            box.Font.Name = _iDropDownInput.Font.Name
            box.Font.Names = _iDropDownInput.Font.Names
            box.Font.Italic = _iDropDownInput.Font.Italic
            box.Font.Overline = _iDropDownInput.Font.Overline
            box.Font.Underline = _iDropDownInput.Font.Underline

            box.TabIndex = _iDropDownInput.TabIndex
            box.ToolTip = _iDropDownInput.ToolTip

            box.BackColor = _iDropDownInput.BackColor
            box.BorderWidth = _iDropDownInput.BorderWidth
            box.BorderStyle = _iDropDownInput.BorderStyle
            box.BorderColor = _iDropDownInput.BorderColor

        End Sub

    End Class

End Namespace
