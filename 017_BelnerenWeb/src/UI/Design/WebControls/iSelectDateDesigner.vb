' Builds the design-time preview markup for an iSelectDate. Initialize stores a typed reference to
' the component, and GetDesignTimeHtml copies that control's text, size, font, colours and border
' onto a single text box. It then places the box beside a calendar image in a one-cell,
' zero-padding table and renders that table to a string. Initialize must run first, since the
' preview reads only the stored field.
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

    Public Class iSelectDateDesigner
        Inherits ControlDesigner

        Public Sub Initialize1()
        End Sub

        Private _iSelectDate As iSelectDate

        Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
            ' The cast throws for any component that is not an iSelectDate.
            _iSelectDate = CType(component, iSelectDate)
            MyBase.Initialize(component)
        End Sub

        Public Overrides Function GetDesignTimeHtml() As String

            Dim sw As New StringWriter
            Dim w As New HtmlTextWriter(sw)
            Dim t As New TextBox
            t.Text = _iSelectDate.iValue
            t.Width = _iSelectDate.Width
            t.Height = _iSelectDate.Height
            t.ForeColor = _iSelectDate.ForeColor
            t.Font.Bold = _iSelectDate.Font.Bold
            t.Font.Size = _iSelectDate.Font.Size
            t.Font.Name = _iSelectDate.Font.Name
            t.Font.Names = _iSelectDate.Font.Names
            t.Font.Italic = _iSelectDate.Font.Italic
            t.Font.Overline = _iSelectDate.Font.Overline
            t.Font.Underline = _iSelectDate.Font.Underline

            t.TabIndex = _iSelectDate.TabIndex
            t.ToolTip = _iSelectDate.ToolTip

            t.BackColor = _iSelectDate.BackColor
            t.BorderWidth = _iSelectDate.BorderWidth
            t.BorderStyle = _iSelectDate.BorderStyle
            t.BorderColor = _iSelectDate.BorderColor

            Dim i As New Image
            ' The resource value is joined to the file name with no separator, so a folder such as
            ' "images/" needs its trailing slash to give "images/Calendar.gif".
            i.ImageUrl = _iSelectDate.CalendarResource & "Calendar.gif"
            i.ImageAlign = ImageAlign.Top
            i.BorderWidth = Unit.Pixel(0)
            Dim c As New TableCell
            c.Controls.Add(t)
            c.Controls.Add(i)
            ' Without wrapping, the image stays on the same line as the text box.
            c.Wrap = False
            Dim r As New TableRow
            r.Cells.Add(c)
            Dim q As New Table
            q.CellPadding = 0
            q.CellSpacing = 0
            q.Rows.Add(r)

            ' Only the table is rendered, so the preview is a static snapshot, and none of these
            ' temporary controls are kept after the call.
            q.RenderControl(w)
            Return sw.ToString

        End Function

    End Class

End Namespace
