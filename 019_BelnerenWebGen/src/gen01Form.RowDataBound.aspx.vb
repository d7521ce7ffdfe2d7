' Each RowDataBound handler fills one grid's data rows with a "..." link in the last cell, which
' calls the client-side OpenWindow function. The call passes a window tag and a query string built
' from the pgid and pid values (read through iValue), a gid value specific to that grid, and the
' row's key from cell 1. The handlers differ only in the pagetype, the gid source and the window
' tag, and some choose these by codept or new_formtype. The paper orientation handler derives
' width and height from papersize. setNewGridViewAttributes sets which NewFormView columns are
' shown for a form type.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Belneren.Web.UI.WebControls

Imports Belneren.Web.Business.Gen
Imports System.Data.Common
Imports System.Text
Imports System.Web.Security
Imports System.Web

Imports Belneren.Web.Business
Imports System.Data
Imports Belneren.Web.Utility
Imports Belneren.Web.Controls

Partial Public Class gen01Form
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Although the name says form view, the event args are GridViewRowEventArgs, so these are
    ''' GridView rows. For a data row with a key in cell 1 and existing controls in the last cell,
    ''' the last cell is replaced by a link that opens window type 'f' with pagetype f and gid from
    ''' f_gid.
    ''' </summary>
    Private Sub MasterFormView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles MasterFormView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        ' The prefix is rebuilt on every call, so each row appends its own fid to a fresh string.
        ' For example, pgid 5, pid 7, f_gid 3 and a cell text of 42 give
        ' "pagetype=f&pgid=5&pid=7&gid=3&fid=42".
        iHref = "pagetype=" & "f" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & f_gid.iValue & _
        "&fid="
        row = e.Row
        ' Only data rows are changed; header, footer, pager and other row types render as the
        ' markup defines them.
        Select Case row.RowType
            Case DataControlRowType.DataRow
                ' Both conditions must hold: cell 1 is not empty, and the last cell already has
                ' child controls. A row whose last cell holds only text keeps it unchanged. The
                ' grid needs at least two cells per row for Cells(1) to exist.
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    ' Cell 1's rendered text is appended as the fid value as it stands, without
                    ' URL encoding.
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    ' Clearing removes whatever the column placed in the cell, so the new link is
                    ' its only child.
                    infotc.Controls.Clear()
                    ' No NavigateUrl is set, so the link acts only through its onclick script.
                    link = New HyperLink
                    link.Text = "..."
                    ' JavaScriptStringEncode escapes quotes and backslashes so the query string
                    ' stays inside the single-quoted JavaScript argument.
                    link.Attributes.Add("onclick", "javascript:OpenWindow('f','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    ' This renders as an attribute on the row's tr element, and its value is a
                    ' fixed literal string.
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Same row handling as MasterFormView_RowDataBound, but the pagetype and window tag depend on
    ''' codept, and gid comes from bg_gid.
    ''' </summary>
    Private Sub DetailGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DetailGridView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        Dim tmpurl As String = ""
        iHref = ""
        tmpurl = ""
        ' codept "17", "12" or "20" selects bgm, and every other value selects bg. For example,
        ' codept "12" with bg_gid 4 gives the prefix "pagetype=bgm&pgid=…&pid=…&gid=4&fid=".
        If codept.iValue = "17" Or codept.iValue = "12" Or codept.iValue = "20" Then
            iHref = "pagetype=" & "bgm" & _
            "&pgid=" & pgid.iValue & _
            "&pid=" & pid.iValue & _
            "&gid=" & bg_gid.iValue & _
            "&fid="

            ' tmpurl holds the start of the onclick call, up to the quote that opens the argument;
            ' the encoded query string and the closing "');" are added when the link is built.
            tmpurl = "javascript:OpenWindow('bgm','"
        Else
            iHref = "pagetype=" & "bg" & _
            "&pgid=" & pgid.iValue & _
            "&pid=" & pid.iValue & _
            "&gid=" & bg_gid.iValue & _
            "&fid="

            tmpurl = "javascript:OpenWindow('bg','"
        End If

        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    ' The window tag chosen above is joined here with the encoded query string.
                    ' That keeps the tag and the pagetype in step: both are bgm or both are bg.
                    link.Attributes.Add("onclick", tmpurl & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Handles data rows of DetailFormView with pagetype bf, gid from bf_gid and window tag 'bf'.
    ''' Unlike the first two handlers, it also gives the link a fixed width.
    ''' </summary>
    Private Sub DetailFormView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DetailFormView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "bf" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & bf_gid.iValue & _
        "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                    If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    ' The width is set as a 15-pixel style width on the anchor, which keeps the
                    ' "..." cell narrow.
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('bf','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Handles data rows of BatchQueryView with pagetype bq and gid from batch_gid. It uses the
    ''' window tag 'MasterGridQuery' rather than a tag matching the pagetype.
    ''' </summary>
    Private Sub BatchQueryView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles BatchQueryView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "bq" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & batch_gid.iValue & _
        "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('MasterGridQuery','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Handles data rows of BatchContentView. It matches BatchQueryView_RowDataBound except that
    ''' the pagetype is bc; both read gid from batch_gid and open 'MasterGridQuery'.
    ''' </summary>
    Private Sub BatchContentView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles BatchContentView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "bc" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & batch_gid.iValue & _
        "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('MasterGridQuery','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Handles data rows of ReportQueryView with pagetype rq, gid from report_gid and window tag
    ''' 'MasterGridQuery'.
    ''' </summary>
    Private Sub ReportQueryView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportQueryView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "rq" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & report_gid.iValue & _
        "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('MasterGridQuery','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Handles data rows of ReportContentView. It matches ReportQueryView_RowDataBound except that
    ''' the pagetype is rc; both read gid from report_gid.
    ''' </summary>
    Private Sub ReportContentView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportContentView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "rc" & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & report_gid.iValue & _
        "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('MasterGridQuery','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Handles data rows of TjReportView. The pagetype is empty and gid repeats the pgid value. For
    ''' example, pgid 5, pid 7 and a cell text of 42 give
    ''' "pagetype=&amp;pgid=5&amp;pid=7&amp;gid=5&amp;fid=42", opened as 'MasterGridQuery'.
    ''' </summary>
    Private Sub TjReportView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles TjReportView.RowDataBound
        Dim row As GridViewRow
        Dim iHref As String
        Dim i As Integer
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        iHref = "pagetype=" & "" & _
                "&pgid=" & pgid.iValue & _
                "&pid=" & pid.iValue & _
                "&gid=" & pgid.iValue & _
                "&fid="
        row = e.Row
        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", "javascript:OpenWindow('MasterGridQuery','" & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Handles data rows of NewFormView. The pagetype and the window tag both come from
    ''' new_formtype, and codept can change the pagetype, so one handler serves every kind of new
    ''' form.
    ''' </summary>
    Private Sub NewFormView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles NewFormView.RowDataBound
        Dim row As GridViewRow
        Dim iHref, tmpgid, tmphref As String
        Dim link As HyperLink
        Dim infotc As TableCell
        iHref = ""
        tmpgid = ""
        tmphref = ""
        ' The pagetype and the window tag can differ. With codept "12", "g" gives pagetype bgm but
        ' window 'g'. With codept "12" or "20", "bg" gives bgm but window 'bg'. "qu" gives
        ' pagetype g with window 'qu'. If no case matches, both stay empty strings.
        Select Case new_formtype.iValue
            Case "g"
                If codept.iValue = "12" Then
                    tmpgid = "bgm"
                Else
                    tmpgid = "g"
                End If
                tmphref = "javascript:OpenWindow('g','"
            Case "f"
                tmpgid = "f"
                tmphref = "javascript:OpenWindow('f','"
            Case "bg"
                If Me.codept.iValue = "12" Or Me.codept.iValue = "20" Then
                    tmpgid = "bgm"
                Else
                    tmpgid = "bg"
                End If
                tmphref = "javascript:OpenWindow('bg','"
            Case "bf"
                tmpgid = "bf"
                tmphref = "javascript:OpenWindow('bf','"
            Case "qu"
                tmpgid = "g"
                tmphref = "javascript:OpenWindow('qu','"
        End Select

        ' gid comes from new_gid whatever the form type, unlike the other handlers, which each
        ' read their own gid control.
        iHref = "pagetype=" & tmpgid & _
        "&pgid=" & pgid.iValue & _
        "&pid=" & pid.iValue & _
        "&gid=" & new_gid.iValue & _
        "&fid="
        row = e.Row

        Select Case row.RowType
            Case DataControlRowType.DataRow
                If (Not row.Cells(1).Text = "") AndAlso (row.Cells(row.Cells.Count - 1).HasControls) Then
                    iHref &= row.Cells(1).Text
                    infotc = row.Cells(row.Cells.Count - 1)
                    infotc.Controls.Clear()
                    link = New HyperLink
                    link.Text = "..."
                    link.Width = Unit.Pixel(15)
                    link.Attributes.Add("onclick", tmphref & HttpUtility.JavaScriptStringEncode(iHref) & "');")
                    link.CssClass = "linkbutton"
                    infotc.Controls.Add(link)
                    row.Attributes("RowState") = "RowState.Edit"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the orientation choice changes and writes paperwidth and paperheight as strings.
    ''' The current papersize selection decides the numbers, so changing papersize alone does not
    ''' update them here.
    ''' </summary>
    Private Sub paperhv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles paperhv.SelectedIndexChanged
        Dim papersizeKey_w, papersizeKey_h As String

        ' These are the ISO A3 and A4 sizes in centimetres, with the short side first. Any other
        ' value, including an empty one, falls back to the A4 pair.
        Select Case Me.papersize.iValue
            Case "A3"
                papersizeKey_w = "29.7"
                papersizeKey_h = "42"
            Case "A4"
                papersizeKey_w = "21"
                papersizeKey_h = "29.7"
            Case Else
                papersizeKey_w = "21"
                papersizeKey_h = "29.7"
        End Select

        ' "h" writes the long side as height, and any other orientation value swaps the two. For
        ' example, with A3, "h" gives height 42 and width 29.7; otherwise it gives height 29.7 and
        ' width 42.
        If paperhv.iValue = "h" Then
            paperheight.iValue = papersizeKey_h
            paperwidth.iValue = papersizeKey_w
        Else
            paperheight.iValue = papersizeKey_w
            paperwidth.iValue = papersizeKey_h
        End If
    End Sub

    ''' <summary>
    ''' Sets the visibility of NewFormView's columns 1 to 14, and the header text of column 11, for
    ''' the given form type. It uses codept as well for "bg".
    ''' </summary>
    Private Sub setNewGridViewAttributes(ByVal formtype As String)
        ' The border colour attribute is set on every call, before the form type is checked.
        NewFormView.Attributes("bordercolor") = "#666666"
        ' Only columns 1 to 14 are touched; column 0 and any later columns keep their current
        ' visibility. The grid must have at least 15 columns. An unmatched formtype leaves every
        ' column as it was.
        Select Case formtype
            ' The "g" layout hides columns 3, 8, 13 and 14. "qu", and "bg" when codept is not
            ' "20", use this same layout. Column 11's header comes from the message key
            ' gen01fieldg_isdisplaygrid.
            Case "g"
                Me.NewFormView.Columns(1).Visible = True
                Me.NewFormView.Columns(2).Visible = True
                Me.NewFormView.Columns(3).Visible = False
                Me.NewFormView.Columns(4).Visible = True
                Me.NewFormView.Columns(5).Visible = True
                Me.NewFormView.Columns(6).Visible = True
                Me.NewFormView.Columns(7).Visible = True
                Me.NewFormView.Columns(8).Visible = False
                Me.NewFormView.Columns(9).Visible = True
                Me.NewFormView.Columns(10).Visible = True
                Me.NewFormView.Columns(11).Visible = True
                Me.NewFormView.Columns(12).Visible = True
                Me.NewFormView.Columns(13).Visible = False
                Me.NewFormView.Columns(14).Visible = False
                Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
            ' The "f" layout hides columns 6, 7, 9, 10 and 12 and shows 3, 8, 13 and 14. Column
            ' 11's header uses gen01fieldg_IsDisplay instead. "bf" repeats this layout exactly.
            Case "f"
                Me.NewFormView.Columns(1).Visible = True
                Me.NewFormView.Columns(2).Visible = True
                Me.NewFormView.Columns(3).Visible = True
                Me.NewFormView.Columns(4).Visible = True
                Me.NewFormView.Columns(5).Visible = True
                Me.NewFormView.Columns(6).Visible = False
                Me.NewFormView.Columns(7).Visible = False
                Me.NewFormView.Columns(8).Visible = True
                Me.NewFormView.Columns(9).Visible = False
                Me.NewFormView.Columns(10).Visible = False
                Me.NewFormView.Columns(11).Visible = True
                Me.NewFormView.Columns(12).Visible = False
                Me.NewFormView.Columns(13).Visible = True
                Me.NewFormView.Columns(14).Visible = True
                Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
            Case "bg"
                ' With codept "20", "bg" uses the "f" layout but keeps columns 9 and 10 visible
                ' and takes the isdisplaygrid header. Any other codept gives the "g" layout.
                If Me.codept.iValue = "20" Then
                    Me.NewFormView.Columns(1).Visible = True
                    Me.NewFormView.Columns(2).Visible = True
                    Me.NewFormView.Columns(3).Visible = True
                    Me.NewFormView.Columns(4).Visible = True
                    Me.NewFormView.Columns(5).Visible = True
                    Me.NewFormView.Columns(6).Visible = False
                    Me.NewFormView.Columns(7).Visible = False
                    Me.NewFormView.Columns(8).Visible = True
                    Me.NewFormView.Columns(9).Visible = True
                    Me.NewFormView.Columns(10).Visible = True
                    Me.NewFormView.Columns(11).Visible = True
                    Me.NewFormView.Columns(12).Visible = False
                    Me.NewFormView.Columns(13).Visible = True
                    Me.NewFormView.Columns(14).Visible = True
                    Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
                Else
                    Me.NewFormView.Columns(1).Visible = True
                    Me.NewFormView.Columns(2).Visible = True
                    Me.NewFormView.Columns(3).Visible = False
                    Me.NewFormView.Columns(4).Visible = True
                    Me.NewFormView.Columns(5).Visible = True
                    Me.NewFormView.Columns(6).Visible = True
                    Me.NewFormView.Columns(7).Visible = True
                    Me.NewFormView.Columns(8).Visible = False
                    Me.NewFormView.Columns(9).Visible = True
                    Me.NewFormView.Columns(10).Visible = True
                    Me.NewFormView.Columns(11).Visible = True
                    Me.NewFormView.Columns(12).Visible = True
                    Me.NewFormView.Columns(13).Visible = False
                    Me.NewFormView.Columns(14).Visible = False
                    Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
                End If
            ' Same visibility and column 11 header as the "f" case.
            Case "bf"
                Me.NewFormView.Columns(1).Visible = True
                Me.NewFormView.Columns(2).Visible = True
                Me.NewFormView.Columns(3).Visible = True
                Me.NewFormView.Columns(4).Visible = True
                Me.NewFormView.Columns(5).Visible = True
                Me.NewFormView.Columns(6).Visible = False
                Me.NewFormView.Columns(7).Visible = False
                Me.NewFormView.Columns(8).Visible = True
                Me.NewFormView.Columns(9).Visible = False
                Me.NewFormView.Columns(10).Visible = False
                Me.NewFormView.Columns(11).Visible = True
                Me.NewFormView.Columns(12).Visible = False
                Me.NewFormView.Columns(13).Visible = True
                Me.NewFormView.Columns(14).Visible = True
                Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
            ' Same visibility and column 11 header as the "g" case.
            Case "qu"
                Me.NewFormView.Columns(1).Visible = True
                Me.NewFormView.Columns(2).Visible = True
                Me.NewFormView.Columns(3).Visible = False
                Me.NewFormView.Columns(4).Visible = True
                Me.NewFormView.Columns(5).Visible = True
                Me.NewFormView.Columns(6).Visible = True
                Me.NewFormView.Columns(7).Visible = True
                Me.NewFormView.Columns(8).Visible = False
                Me.NewFormView.Columns(9).Visible = True
                Me.NewFormView.Columns(10).Visible = True
                Me.NewFormView.Columns(11).Visible = True
                Me.NewFormView.Columns(12).Visible = True
                Me.NewFormView.Columns(13).Visible = False
                Me.NewFormView.Columns(14).Visible = False
                Me.NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
        End Select
    End Sub

End Class
