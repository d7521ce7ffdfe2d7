' Describes one toolbar entry and builds the table cell that an iToolBar places for it. The item's
' settings are plain properties: type, title, image URLs, size, enabled flag and drop-down
' children. The iControl property reads these settings along with the owning toolbar's
' DisplayTitle, ClientID, Click and RepeatDirection, and returns a freshly built cell. There are
' two parallel layouts. When titles are shown, the content sits in an inner table behind a spacer
' cell. Otherwise the content goes straight into the returned cell. Drop-down children are emitted
' as raw HTML rows that a client-side click shows and hides.
Namespace UI.WebControls
	''' <summary>
	''' Markup nested inside an item tag is parsed into the DropDownItems collection rather than
	''' being treated as child controls.
	''' </summary>
	<System.ComponentModel.TypeConverter(GetType(iToolbarConverter))> _
	<System.Web.UI.ParseChildren(True, "DropDownItems")> _
	Public Class iToolBarItem
		Implements iToolbarItemInter
		''' <summary>
		''' An item built without arguments renders as an image Button.
		''' </summary>
		Public Sub New()
			ItemType = ToolBarItemType.Button
		End Sub
		Public Sub New(ByVal _ToolBarItemType As ToolBarItemType)
			ItemType = _ToolBarItemType
		End Sub
		''' <summary>
		''' BackImageUrl is the normal image, and the mouseup and mouseout handlers restore it after
		''' a press.
		''' </summary>
		Public Overridable Property BackImageUrl() As String

		''' <summary>
		''' When DownImageUrl is empty, no mousedown handler is written, so pressing the item causes
		''' no visual change.
		''' </summary>
		Public Overridable Property DownImageUrl() As String

		''' <summary>
		''' DisabledImageUrl replaces BackImageUrl whenever Enabled is False, and in that case no
		''' mouse handlers are emitted.
		''' </summary>
		Public Overridable Property DisabledImageUrl() As String

		''' <summary>
		''' The Style object is created on first read, so reading this property never returns
		''' Nothing.
		''' </summary>
		Public ReadOnly Property Style() As System.Web.UI.WebControls.Style
			Get
				If _Style Is Nothing Then
					_Style = New System.Web.UI.WebControls.Style
				End If

				Return _Style
			End Get
		End Property

		Private _Style As System.Web.UI.WebControls.Style
		Private _ID As String
		''' <summary>
		''' The backing fields start at 72 by 36 pixels, which are the same sizes the getters fall
		''' back to.
		''' </summary>
		Private _Width As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Pixel(72)
		Private _Height As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Pixel(36)
		Public Overridable Property imagePath() As String = "../common/images/sub2/"
		Public Overridable Property ItemType() As ToolBarItemType = ToolBarItemType.Button Implements iToolbarItemInter.ItemType
		Public Property ForeColor() As System.Drawing.Color Implements iToolbarItemInter.ForeColor
		Public Overridable Property Tag() As String Implements iToolbarItemInter.Tag
		Public Overridable Property Title() As String Implements iToolbarItemInter.Title
		''' <summary>
		''' A zero-valued unit reads back as 72 pixels. For example, after Width = Unit.Pixel(0) the
		''' getter returns Unit.Pixel(72), while the field keeps the zero.
		''' </summary>
		Public Overridable Property Width() As System.Web.UI.WebControls.Unit Implements iToolbarItemInter.Width
			Get
				If _Width.Value = 0 Then
					Return System.Web.UI.WebControls.Unit.Pixel(72)
				Else
					Return _Width
				End If
			End Get
			Set(ByVal value As System.Web.UI.WebControls.Unit)
				_Width = value
			End Set
		End Property
		''' <summary>
		''' Height works the same way as Width: any zero-valued height reads back as 36 pixels.
		''' </summary>
		Public Overridable Property Height() As System.Web.UI.WebControls.Unit Implements iToolbarItemInter.Height
			Get
				If _Height.Value = 0 Then
					Return System.Web.UI.WebControls.Unit.Pixel(36)
				Else
					Return _Height
				End If
			End Get
			Set(ByVal value As System.Web.UI.WebControls.Unit)
				_Height = value
			End Set
		End Property
		Public Overridable Property AutoPostBack() As Boolean = False Implements iToolbarItemInter.AutoPostBack
		''' <summary>
		''' Enabled controls the image choice, the client handlers and the disabled flags that
		''' iControl writes.
		''' </summary>
		Public Overridable Property Enabled() As Boolean = True Implements iToolbarItemInter.Enabled
		Public Overridable Property IsDisplay() As Boolean = True Implements iToolbarItemInter.IsDisplay

		''' <summary>
		''' DropDownItems is created once per instance and is only rendered when ItemType is
		''' DropDown and the collection has entries.
		''' </summary>
		<System.ComponentModel.Category("DropDown"), System.Web.UI.PersistenceModeAttribute(System.Web.UI.PersistenceMode.InnerDefaultProperty)> _
		 <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
		Public Overridable ReadOnly Property DropDownItems() As iToolBarDropDownCollection = New iToolBarDropDownCollection
		''' <summary>
		''' A new TableCell is built on every read and nothing is cached. ToolBar must not be
		''' Nothing, because its DisplayTitle is read for every item type. The tooltip and the
		''' enabled state are applied to the outer cell whatever the type.
		''' </summary>
		Public Overridable ReadOnly Property iControl(ByVal ToolBar As iToolBar) As System.Web.UI.WebControls.TableCell
			Get
				Dim Cell As System.Web.UI.WebControls.TableCell

				Cell = New System.Web.UI.WebControls.TableCell
				Cell.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
				Cell.ToolTip = Me.Title
				Cell.Enabled = Me.Enabled
				With Me
					' In the titled layout, a one-row inner table holds a spacer cell followed by
					' the content cell.
					If ToolBar.DisplayTitle Then
						Dim Table As New System.Web.UI.WebControls.Table
						Table.CellPadding = 0
						Table.CellSpacing = 0
						Table.BorderWidth = 0

						Dim TR As New System.Web.UI.WebControls.TableRow
						Dim TD As New System.Web.UI.WebControls.TableCell
						TD.Text = "&nbsp;&nbsp;"
						TR.Cells.Add(TD)

						TD = New System.Web.UI.WebControls.TableCell
						TD.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
						Select Case .ItemType
							Case ToolBarItemType.Button
								' The Width getter substitutes 72 pixels for zero, so in practice
								' these checks only skip sizing for non-positive values.
								If .Width.Value > 0 Then
									TD.Width = .Width
								End If
								If .Height.Value > 0 Then
									TD.Height = .Height
								End If
								TD.ForeColor = System.Drawing.Color.White
								TD.Wrap = False
								TD.Style.Add("word-break", "keep-all")
								TD.Style.Add("word-wrap", "normal")
								If .Enabled = True Then
									' Holding the button down shows DownImageUrl as the cell
									' background. Releasing it or moving off restores
									' BackImageUrl.
									If DownImageUrl <> "" Then
										TD.Attributes("onmousedown") = "this.style.backgroundImage='url(" & DownImageUrl & ")'"
									End If
									TD.Attributes("onmouseup") = "this.style.backgroundImage='url(" & BackImageUrl & ")'"
									TD.Attributes("onmouseout") = "this.style.backgroundImage='url(" & BackImageUrl & ")'"
									TD.Style.Add("cursor", "pointer")
									TD.Style.Add("background", "url(" & .BackImageUrl & ") no-repeat")
								Else
									' A disabled button shows DisabledImageUrl with no handlers
									' and without the pointer cursor.
									TD.Style.Add("background", "url(" & .DisabledImageUrl & ") no-repeat")
								End If
								TD.ToolTip = .Title
								TD.Enabled = Me.Enabled
								' The div's 35-pixel left padding plus its 37-pixel width gives 72
								' pixels, which matches the default Width.
								TD.Text = "<div style=""padding-left:35px;width:37px;word-break:keep-all;word-wrap:normal;"">" & .Title & "</div>"
								' This setting overrides the Center alignment set above, so button
								' titles are left-aligned.
								TD.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
							Case ToolBarItemType.HtmlButton
								Dim Button As New System.Web.UI.HtmlControls.HtmlInputButton
								' Element IDs are formed as toolbar ClientID, underscore, then
								' Tag; for example "TB1" and "Save" give "TB1_Save". Tags
								' therefore need to be distinct within one toolbar.
								Button.ID = ToolBar.ClientID & "_" & .Tag
								Button.Attributes("value") = .Title
								If .Width.Value > 0 Then
									' The width and height rules are appended to the style
									' attribute; for example 80 by 36 gives
									' "width:80px;height:36px;". Only the numeric part is used, so
									' the value is always written as px.
									Button.Attributes("style") &= "width:" & .Width.Value.ToString & "px;"
								End If
								If .Height.Value > 0 Then
									Button.Attributes("style") &= "height:" & .Height.Value.ToString & "px;"
								End If
								Button.Disabled = Not Enabled
								TD.Width = .Width '按钮的宽度
								TD.Style.Add("cursor", "pointer")
								TD.Controls.Add(Button)
							Case ToolBarItemType.Space
								' A Space item is just an empty cell 20 pixels wide.
								TD.Width = New System.Web.UI.WebControls.Unit(20)
							Case ToolBarItemType.TextBox
								Dim TextBox As New iTextBox
								' In this layout the text box ID carries a "_TextBox" suffix,
								' whereas the untitled layout uses no suffix. Client script must
								' therefore use the form that matches DisplayTitle.
								TextBox.ID = ToolBar.ClientID & "_" & .Tag & "_TextBox"
								TextBox.Enabled = Me.Enabled
								TextBox.Width = .Width
								TD.Controls.Add(TextBox)
							Case ToolBarItemType.DropDown
								' The drop-down is an inner table with an image cell followed by a
								' narrow cell for the arrow and the popup.
								Dim DropTable As New System.Web.UI.WebControls.Table
								Dim DropTR As System.Web.UI.WebControls.TableRow
								Dim DropTD As System.Web.UI.WebControls.TableCell

								DropTable.BorderWidth = 0
								DropTable.CellPadding = 0
								DropTable.CellSpacing = 0

								DropTR = New System.Web.UI.WebControls.TableRow
								DropTD = New System.Web.UI.WebControls.TableCell

								Dim Image As New System.Web.UI.HtmlControls.HtmlImage
								Image.ID = ToolBar.ClientID & "_" & .Tag
								If .Enabled = True Then
									If DownImageUrl <> "" Then
										Image.Attributes("onmousedown") = "this.src='" & DownImageUrl & "'"
									End If
									Image.Attributes("onmouseup") = "this.src='" & BackImageUrl & "'"
									Image.Attributes("onmouseout") = "this.src='" & BackImageUrl & "'"
									TD.Style.Add("cursor", "pointer")
									Image.Src = .BackImageUrl
								Else
									Image.Src = .DisabledImageUrl
								End If
								Image.Alt = .Title
								Image.Disabled = Not Enabled

								DropTD.Controls.Add(Image)
								DropTR.Cells.Add(DropTD)

								DropTD = New System.Web.UI.WebControls.TableCell
								' The same ID string is used both by the toggle script and by the
								' popup table it targets.
								Dim ChildTable As String = ToolBar.ClientID & "_" & .Tag & "_ChildTable"
								DropTD.Width = New System.Web.UI.WebControls.Unit(10)
								' The arrow cell is 10 pixels wide and holds a glyph in the
								' Webdings font.
								DropTD.Text = "<div><font face='Webdings' size=2>6</font></div>"
								' With no entries, the arrow still renders, but no popup is built
								' and no click handler is attached.
								If .DropDownItems.Count > 0 Then
									If .Enabled = True Then
										' A click anywhere on the outer cell switches the popup's
										' display between 'none' and ''. The popup starts hidden
										' because its inline style includes display:none.
										Cell.Attributes("onclick") = "javascript:var T=document.getElementById('" & ChildTable & "');if(T.style.display=='none'){T.style.display=''}else{T.style.display='none'};"
									End If
									Dim ItemHtml As String = ""
									' The popup is absolutely positioned and 100 wide, so it
									' floats over neighbouring content instead of widening the
									' toolbar.
									ItemHtml = "<table id='" & ChildTable & "' width=100 style='padding-top:4px;cursor:pointer;position:absolute;text-align:left;background-color: #F7F7F7;display:none;color:black;BORDER-RIGHT: #666666 1px solid; BORDER-TOP: #666666 1px solid; FONT-SIZE: 10pt; BORDER-LEFT: #666666 1px solid; BORDER-BOTTOM: #666666 1px solid; BORDER-COLLAPSE: collapse' border=0 cellpadding=0 cellspacing=0>"
									For Each item As iToolBarDropDownItem In .DropDownItems
										If item.ItemType = DropDownItemType.Normal Then
											Dim Click As String = ""
											' When the entry has AutoPostBack set, a click posts
											' back to the toolbar with item.Value as the event
											' argument. Otherwise, if ToolBar.Click names a client
											' function, it is called with the value; for example
											' "doMenu" and "Print" give onclick="doMenu('Print')".
											' If neither applies, the row has no handler.
											If item.AutoPostBack Then
												Click = "onclick=""" & ToolBar.Page.ClientScript.GetPostBackEventReference(ToolBar, item.Value) & """"
											Else
												If ToolBar.Click <> "" Then
													Click = "onclick=""" & ToolBar.Click & "('" & item.Value & "')"""
												End If
											End If

											' Each normal row has a 10-wide gradient strip, the
											' entry text and an empty trailing cell, and its
											' background colour changes on hover.
											ItemHtml &= "<TR " & Click & " onmouseover=""this.bgColor='#88A9FB'"" onmouseout=""this.bgColor='#F7F7F7'"" style='padding: 2px 1px 2px 10px;height:25px'><TD width=10 style='filter: progid:DXImageTransform.Microsoft.Gradient(gradienttype=1, startcolorstr=#DEDBD6, endcolorstr=gray);'>&nbsp;</TD><TD>&nbsp;" & item.Text & "</TD><TD>&nbsp;</TD></TR>"
										ElseIf item.ItemType = DropDownItemType.Separator Then
											' A separator row has no click handler and draws an hr
											' across the two right-hand cells. Entries of any
											' other type are skipped.
											ItemHtml &= "<TR style='padding: 2px 1px 2px 10px;'><TD width=10 style='filter: progid:DXImageTransform.Microsoft.Gradient(gradienttype=1, startcolorstr=#DEDBD6, endcolorstr=gray);'>&nbsp;</TD><TD colspan=2><hr /></TD></TR>"
										End If
									Next
									ItemHtml &= "</table>"
									' The popup HTML is appended after the arrow div, inside the
									' same cell.
									DropTD.Text &= ItemHtml
								End If
								DropTR.Cells.Add(DropTD)

								DropTable.Rows.Add(DropTR)

								TD.Controls.Add(DropTable)

							Case ToolBarItemType.Separator
								' A Separator item is a 1-pixel cell with an inset border.
								TD.Style.Add("border", "1px inset")
								TD.Width = New System.Web.UI.WebControls.Unit(1)

						End Select
						TR.Cells.Add(TD)
						Table.Rows.Add(TR)

						' In vertical mode a new empty row follows the content row. In any other
						' direction, the content row object is passed to Rows.Add a second time.
						If ToolBar.RepeatDirection = System.Web.UI.WebControls.RepeatDirection.Vertical Then
							TR = New System.Web.UI.WebControls.TableRow
						End If
						Table.Rows.Add(TR)

						Cell.Controls.Add(Table)
					Else
						' In the untitled layout, content goes straight into the returned cell.
						' The title then appears only as tooltip or alt text.
						Select Case .ItemType
							Case ToolBarItemType.Button
								' Here a Button renders as a plain image, and its Src depends on
								' Enabled.
								Dim Image As New System.Web.UI.HtmlControls.HtmlImage
								Image.ID = ToolBar.ClientID & "_" & .Tag
								If .Enabled = True Then
									Image.Src = .BackImageUrl
								Else
									Image.Src = .DisabledImageUrl
								End If
								If .Width.Value > 0 Then
									' Only the numeric part of the Unit is used, so the image is
									' sized in pixels whatever the unit type.
									Image.Width = .Width.Value
								End If
								If .Height.Value > 0 Then
									Image.Height = .Height.Value
								End If
								' The cell takes the getter values, so an item with zero sizes
								' still gets a 72 by 36 cell.
								Cell.Width = .Width
								Cell.Height = .Height
								If .Enabled = True Then
									' The image swaps its src on press and restores it, just as
									' the titled layout does with the background.
									If DownImageUrl <> "" Then Image.Attributes("onmousedown") = "this.src='" & DownImageUrl & "'"
									Image.Attributes("onmouseup") = "this.src='" & BackImageUrl & "'"
									Image.Attributes("onmouseout") = "this.src='" & BackImageUrl & "'"
								End If
								Image.Alt = .Title
								' In this layout the pointer cursor is added whether or not the
								' item is enabled.
								Cell.Style.Add("cursor", "pointer")
								Cell.Controls.Add(Image)

							Case ToolBarItemType.HtmlButton
								Dim Button As New System.Web.UI.HtmlControls.HtmlInputButton
								Button.ID = ToolBar.ClientID & "_" & .Tag
								Button.Attributes("value") = .Title
								If .Width.Value > 0 Then
									Button.Attributes("style") &= "width:" & .Width.Value.ToString & "px;"
								End If
								If .Height.Value > 0 Then
									Button.Attributes("style") &= "height:" & .Height.Value.ToString & "px;"
								End If
								Button.Disabled = Not Enabled
								Cell.Width = .Width '按钮的宽度
								Cell.Style.Add("cursor", "pointer")
								Cell.Controls.Add(Button)
							Case ToolBarItemType.Space
								Cell.Width = New System.Web.UI.WebControls.Unit(20)
							Case ToolBarItemType.TextBox
								Dim TextBox As New iTextBox
								' The text box ID has no suffix here, for example "TB1_Search".
								TextBox.ID = ToolBar.ClientID & "_" & .Tag
								TextBox.Width = .Width
								Cell.Controls.Add(TextBox)
							Case ToolBarItemType.DropDown
								' The untitled drop-down has the same structure as the titled one,
								' but the inner table goes directly into Cell.
								Dim Table As New System.Web.UI.WebControls.Table
								Dim TR As System.Web.UI.WebControls.TableRow
								Dim TD As System.Web.UI.WebControls.TableCell

								Table.BorderWidth = 0
								Table.CellPadding = 0
								Table.CellSpacing = 0

								TR = New System.Web.UI.WebControls.TableRow
								TD = New System.Web.UI.WebControls.TableCell

								Dim Image As New System.Web.UI.HtmlControls.HtmlImage
								Image.ID = ToolBar.ClientID & "_" & .Tag
								If .Enabled = True Then
									If DownImageUrl <> "" Then
										Image.Attributes("onmousedown") = "this.src='" & DownImageUrl & "'"
									End If
									Image.Attributes("onmouseup") = "this.src='" & BackImageUrl & "'"
									Image.Attributes("onmouseout") = "this.src='" & BackImageUrl & "'"
									Cell.Style.Add("cursor", "pointer")
									Image.Src = .BackImageUrl
								Else
									Image.Src = .DisabledImageUrl
								End If
								Image.Alt = .Title
								Image.Disabled = Not Enabled

								TD.Controls.Add(Image)
								TR.Cells.Add(TD)

								TD = New System.Web.UI.WebControls.TableCell
								Dim ChildTable As String = ToolBar.ClientID & "_" & .Tag & "_ChildTable"
								TD.Width = New System.Web.UI.WebControls.Unit(10)
								TD.Text = "<div><font face='Webdings' size=2>6</font></div>"
								If .DropDownItems.Count > 0 Then
									If .Enabled = True Then
										' This toggle is attached to the outer cell only while the
										' item is enabled and has entries.
										Cell.Attributes("onclick") = "javascript:var T=document.getElementById('" & ChildTable & "');if(T.style.display=='none'){T.style.display=''}else{T.style.display='none'}"
									End If
									Dim ItemHtml As String = ""
									ItemHtml = "<table id='" & ChildTable & "' width=100 style='padding-top:4px;cursor:pointer;position:absolute;text-align:left;background-color: #F7F7F7;display:none;color:black;BORDER-RIGHT: #666666 1px solid; BORDER-TOP: #666666 1px solid; FONT-SIZE: 10pt; BORDER-LEFT: #666666 1px solid; BORDER-BOTTOM: #666666 1px solid; BORDER-COLLAPSE: collapse' border=0 cellpadding=0 cellspacing=0>"
									For Each item As iToolBarDropDownItem In .DropDownItems
										If item.ItemType = DropDownItemType.Normal Then
											Dim Click As String = ""
											If item.AutoPostBack Then
												Click = "onclick=""" & ToolBar.Page.ClientScript.GetPostBackEventReference(ToolBar, item.Value) & """"
											Else
												If ToolBar.Click <> "" Then
													Click = "onclick=""" & ToolBar.Click & "('" & item.Value & "')"""
												End If
											End If

											ItemHtml &= "<TR " & Click & " onmouseover=""this.bgColor='#88A9FB'"" onmouseout=""this.bgColor='#F7F7F7'"" style='padding: 2px 1px 2px 10px;height:25px'><TD width=10 style='filter: progid:DXImageTransform.Microsoft.Gradient(gradienttype=1, startcolorstr=#DEDBD6, endcolorstr=gray);'>&nbsp;</TD><TD>&nbsp;" & item.Text & "</TD><TD>&nbsp;</TD></TR>"
										ElseIf item.ItemType = DropDownItemType.Separator Then
											ItemHtml &= "<TR style='padding: 2px 1px 2px 10px;'><TD width=10 style='filter: progid:DXImageTransform.Microsoft.Gradient(gradienttype=1, startcolorstr=#DEDBD6, endcolorstr=gray);'>&nbsp;</TD><TD colspan=2><hr /></TD></TR>"
										End If
									Next
									ItemHtml &= "</table>"
									TD.Text &= ItemHtml
								End If
								TR.Cells.Add(TD)

								Table.Rows.Add(TR)

								Cell.Controls.Add(Table)

							Case ToolBarItemType.Separator

								' The untitled separator styles the returned cell itself, 1 pixel
								' wide with an inset border.
								Cell.Style.Add("border", "1px inset")
								Cell.Width = New System.Web.UI.WebControls.Unit(1)
						End Select
					End If
					' The cell is returned with no parent, and the caller is responsible for
					' adding it to the toolbar's row.
					Return Cell
				End With
			End Get
		End Property
	End Class
End Namespace
