' Builds the design-time HTML preview of the toolbar control. Initialize stores the component
' being designed, and GetDesignTimeHtml then reads it to build a single-row table. That row starts
' with a narrow cell holding a stack of tiny inset-bordered images, followed by one cell per
' displayed item from mItems and then from Items, each added by GenerateHTML, and an optional
' session cell obtained from ButtonClass.GetSession. GenerateHTML lays an item out either as a
' two-row block (control above its Tag caption) when DisplayTitle is set, or as the bare control
' otherwise. The finished table is rendered through an HtmlTextWriter into the returned string, so
' Initialize must have run first.
Imports System.ComponentModel.Design
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Design
Imports System.Web.UI.Design.WebControls
Imports System.ComponentModel
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls

Namespace UI.Design.WebControls
    Public Class iToolBarDesigner
        Inherits System.Web.UI.Design.ControlDesigner

        ''' <summary>
        ''' The toolbar being designed, set by Initialize and read by every rendering step; until
        ''' Initialize runs it is Nothing and GetDesignTimeHtml would fail on its first access.
        ''' </summary>
        Private xToolBar As iToolBar
        Public Sub m()

        End Sub
        Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
            ' The IComponent is narrowed to iToolBar by implicit conversion, so designing a
            ' component of any other type raises an InvalidCastException here, before the base
            ' designer is initialized.
            xToolBar = component
            MyBase.Initialize(component)
        End Sub

        ''' <summary>
        ''' Appends at most one cell to the given row for a single toolbar item; the cell's content
        ''' depends on the item type and on the toolbar-wide DisplayTitle setting.
        ''' </summary>
        Private Sub GenerateHTML(ByVal TL As iToolBarItem, ByVal row As TableRow)
            ' Items with IsDisplay off add no cell at all, so they take no space in the preview.
            If TL.IsDisplay Then
                Dim cell1 = New TableCell()
                Dim table1 As Table
                Dim cell2 As TableCell
                Dim row1 As TableRow
                Dim image1 As System.Web.UI.HtmlControls.HtmlImage
                Dim button1 As System.Web.UI.HtmlControls.HtmlInputButton
                Dim text1 As iTextBox
                Dim img1, img As System.Web.UI.HtmlControls.HtmlImage
                Dim inputbutton As System.Web.UI.HtmlControls.HtmlInputButton
                Dim textbox As iTextBox
                Dim imageDDL As System.Web.UI.HtmlControls.HtmlImage

                cell1.Enabled = TL.Enabled

                ' Title layout: a borderless nested table whose first row holds the item's control
                ' and whose second row shows the item's Tag as a caption.
                If xToolBar.DisplayTitle = True Then
                    table1 = New Table()
                    table1.CellPadding = 0
                    table1.CellSpacing = 0
                    table1.BorderWidth = 0
                    row1 = New TableRow()
                    cell2 = New TableCell()
                    cell2.HorizontalAlign = HorizontalAlign.Center
                    Select Case TL.ItemType
                        Case ToolBarItemType.Image
                            image1 = New System.Web.UI.HtmlControls.HtmlImage()
                            ' Enabled images get mouse handlers that swap the source; disabled
                            ' ones only show DisabledImageUrl. With BackImageUrl "up.gif" and
                            ' DownImageUrl "down.gif", pressing shows down.gif and releasing or
                            ' leaving restores up.gif.
                            If TL.Enabled = True Then
                                image1.Src = TL.BackImageUrl
                                ' With no DownImageUrl no mousedown handler is written, so the
                                ' image does not change on press.
                                If TL.DownImageUrl <> "" Then
                                    image1.Attributes("onmousedown") = "this.src='" & TL.DownImageUrl & "'"
                                End If
                                image1.Attributes("onmouseup") = "this.src='" & TL.BackImageUrl & "'"
                                image1.Attributes("onmouseout") = "this.src='" & TL.BackImageUrl & "'"
                            Else
                                image1.Src = TL.DisabledImageUrl
                            End If
                            ' Only the numeric part of the Unit is used and its unit type is
                            ' ignored; an empty Unit has value 0, so the image keeps its natural
                            ' size.
                            If TL.Width.Value > 0 Then
                                image1.Width = TL.Width.Value
                            End If
                            If TL.Height.Value > 0 Then
                                image1.Height = TL.Height.Value
                            End If
                            cell2.Controls.Add(image1)
                        Case ToolBarItemType.Button
                            button1 = New System.Web.UI.HtmlControls.HtmlInputButton()
                            ' In this layout the button's ID comes from Tag and its label from
                            ' Title.
                            button1.ID = TL.Tag
                            button1.Attributes("value") = TL.Title
                            If TL.Width.Value > 0 Then
                                With button1.Attributes
                                    ' Width and height are appended to any existing style text, so
                                    ' a 40 by 20 item yields "width:40px;height:20px;".
                                    .Item("style") = .Item("style") & "width:" & TL.Width.Value.ToString + "px;"
                                End With
                            End If
                            If TL.Height.Value > 0 Then
                                With button1.Attributes
                                    .Item("style") = .Item("style") & "height:" & TL.Height.Value.ToString + "px;"
                                End With
                            End If
                            cell2.Width = TL.Width
                            cell2.Style.Add("cursor", "pointer")
                            cell2.Controls.Add(button1)
                        Case ToolBarItemType.Space
                            ' A Space item is rendered as an empty cell fixed at 20 pixels.
                            cell2.Width = Unit.Pixel(20)
                        Case ToolBarItemType.TextBox
                            text1 = New iTextBox()
                            ' The textbox ID is the Tag with a suffix, so Tag "Find" gives
                            ' "Find_TextBox".
                            text1.ID = TL.Tag & "_TextBox"
                            text1.Width = TL.Width
                            cell2.Controls.Add(text1)
                        Case ToolBarItemType.DropDown
                            img1 = New System.Web.UI.HtmlControls.HtmlImage()
                            If TL.Enabled = True Then
                                img1.Src = TL.BackImageUrl
                                If TL.DownImageUrl <> "" Then
                                    img1.Attributes("onmousedown") = "this.src='" & TL.DownImageUrl & "'"
                                End If
                                img1.Attributes("onmouseup") = "this.src='" & TL.BackImageUrl & "'"
                                img1.Attributes("onmouseout") = "this.src='" & TL.BackImageUrl & "'"
                            Else
                                img1.Src = TL.DisabledImageUrl
                            End If
                            If TL.Width.Value > 0 Then
                                img1.Width = TL.Width.Value
                            End If
                            If TL.Height.Value > 0 Then
                                img1.Height = TL.Height.Value
                            End If
                            cell2.Controls.Add(img1)
                            ' A second, fixed arrow image follows the item's own image. It has no
                            ' mouse handlers and ignores Enabled and the item size.
                            img1 = New System.Web.UI.HtmlControls.HtmlImage()
                            img1.Src = "../common/images/sub2/but-ddl.gif"
                            cell2.Controls.Add(img1)
                        Case ToolBarItemType.Separator
                            ' Separator styling goes on the outer cell1 rather than cell2, so in
                            ' this layout the inset border and gray fill surround both the control
                            ' row and the caption row.
                            cell1.Style.Add("border", "1px inset")
                            cell1.BackColor = Drawing.Color.LightGray
                    End Select
                    row1.Cells.Add(cell2)
                    table1.Rows.Add(row1)

                    row1 = New TableRow()
                    cell2 = New TableCell()
                    cell2.HorizontalAlign = HorizontalAlign.Center
                    ' The caption row shows the raw Tag for every item type, including Space and
                    ' Separator.
                    cell2.Text = TL.Tag
                    row1.Cells.Add(cell2)
                    table1.Rows.Add(row1)

                    cell1.Controls.Add(table1)
                Else
                    ' Plain layout: controls go straight into cell1 with no caption row.
                    Select Case TL.ItemType
                        Case ToolBarItemType.Image
                            ' Unlike the title layout, images here get Tag as their ID and always
                            ' show BackImageUrl, with no press handlers and no disabled image.
                            img = New System.Web.UI.HtmlControls.HtmlImage()
                            img.ID = TL.Tag
                            img.Src = TL.BackImageUrl
                            If TL.Width.Value > 0 Then
                                img.Width = TL.Width.Value
                            End If
                            If TL.Height.Value > 0 Then
                                img.Height = TL.Height.Value
                            End If
                            cell1.Controls.Add(img)
                        Case ToolBarItemType.Button
                            inputbutton = New System.Web.UI.HtmlControls.HtmlInputButton()
                            inputbutton.ID = TL.Tag
                            ' Here the button label is the Tag, not the Title used in the title
                            ' layout.
                            inputbutton.Attributes("value") = TL.Tag
                            If TL.Width.Value > 0 Then
                                With inputbutton.Attributes
                                    .Item("style") = .Item("style") & "width:" & TL.Width.Value.ToString + "px;"
                                End With
                            End If
                            If TL.Height.Value > 0 Then
                                With inputbutton.Attributes
                                    .Item("style") = .Item("style") & "height:" & TL.Height.Value.ToString + "px;"
                                End With
                            End If
                            cell1.Width = TL.Width
                            cell1.Controls.Add(inputbutton)
                        Case ToolBarItemType.TextBox
                            textbox = New iTextBox()
                            textbox.ID = TL.Tag & "_TextBox"
                            textbox.Width = TL.Width
                            cell1.Controls.Add(textbox)
                        Case ToolBarItemType.DropDown
                            imageDDL = New System.Web.UI.HtmlControls.HtmlImage()
                            If TL.Enabled = True Then
                                imageDDL.Src = TL.BackImageUrl
                                If TL.DownImageUrl <> "" Then
                                    imageDDL.Attributes("onmousedown") = "this.src='" & TL.DownImageUrl & "'"
                                End If
                                imageDDL.Attributes("onmouseup") = "this.src='" & TL.BackImageUrl & "'"
                                imageDDL.Attributes("onmouseout") = "this.src='" & TL.BackImageUrl & "'"
                            Else
                                imageDDL.Src = TL.DisabledImageUrl
                            End If
                            If TL.Width.Value > 0 Then
                                imageDDL.Width = TL.Width.Value
                            End If
                            If TL.Height.Value > 0 Then
                                imageDDL.Height = TL.Height.Value
                            End If
                            cell1.Controls.Add(imageDDL)
                            imageDDL = New System.Web.UI.HtmlControls.HtmlImage()
                            imageDDL.Src = "../common/images/sub2/but-ddl.gif"
                            cell1.Controls.Add(imageDDL)
                        Case ToolBarItemType.Space
                            cell1.Width = Unit.Pixel(20)
                        Case ToolBarItemType.Separator
                            cell1.Style.Add("border", "1px inset")
                            cell1.BackColor = Drawing.Color.LightGray
                    End Select
                End If
                ' The item's single cell is appended last, after all of its content and styling
                ' are set.
                row.Cells.Add(cell1)
            End If
        End Sub

        ''' <summary>
        ''' Produces the whole preview markup from the stored toolbar. Cells appear left to right in
        ''' this order: the leading cell, the ID placeholder when the toolbar has no items, the
        ''' mItems cells, the Items cells and the session cell.
        ''' </summary>
        Public Overrides Function GetDesignTimeHtml() As String
            Dim sw As New System.IO.StringWriter()
            Dim tw As New HtmlTextWriter(sw)
            Dim table As New Table()
            Dim row As TableRow
            Dim cell As TableCell
            table.BackColor = xToolBar.BackColor
            table.CellPadding = 0
            table.CellSpacing = 0
            row = New TableRow()
            cell = New TableCell()

            ' The leading cell holds a nested table of 1×1 images with inset borders, four rows
            ' normally and six when DisplayTitle is on, so it grows with the taller two-row items.
            Dim str As String = ""
            str = "<table border=0 width=2 cellspacing=0 cellpadding=1 valign=middle align=center>"
            str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
            str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
            str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
            str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
            If xToolBar.DisplayTitle = True Then
                str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
                str += "<tr><td><img style='border:1px inset' height=1 width=1></td></tr>"
            End If

            str += "</table>"
            cell.Text = str
            cell.Width = Unit.Pixel(20)
            cell.HorizontalAlign = HorizontalAlign.Center
            cell.VerticalAlign = VerticalAlign.Middle
            row.Cells.Add(cell)

            ' When both item collections are empty, the toolbar's ID is shown in an 80-pixel cell
            ' so the empty control still has visible content.
            If xToolBar.Items.Count + xToolBar.mItems.Count = 0 Then
                cell = New TableCell()

                cell.Text = xToolBar.ID
                cell.Width = Unit.Pixel(80)
                row.Cells.Add(cell)
            End If

            ' mItems are rendered before Items, so they always appear to the left of them.
            For Each TL As iToolBarItem In xToolBar.mItems
                GenerateHTML(TL, row)
            Next
            For Each TL As iToolBarItem In xToolBar.Items
                GenerateHTML(TL, row)
            Next

            ' The session cell, when enabled, is always the rightmost cell.
            If xToolBar.DisplaySession Then
                cell = ButtonClass.GetSession(xToolBar.ProgramID, xToolBar.UserID, xToolBar)
                row.Cells.Add(cell)
            End If
            table.Rows.Add(row)
            ' The table is written through the HtmlTextWriter into the StringWriter, whose
            ' accumulated text is the returned HTML.
            table.RenderControl(tw)

            Return sw.ToString()
        End Function

        Public Overrides Sub UpdateDesignTimeHtml()
            MyBase.UpdateDesignTimeHtml()
        End Sub

    End Class
End Namespace
