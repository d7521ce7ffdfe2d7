Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Namespace Utility
''' <summary>
''' Renders a web control, or a grid built from a DataView, to HTML and saves it as a uniquely named
''' file under common/tmp. It then registers a script that opens exportwindow.aspx in a popup with
''' that file name. All three entry points share this pipeline and differ only in how the control to
''' render is obtained.
''' </summary>
Public Class ExportData

#Region "  Export Data "
    ''' <summary>
    ''' Renders the given control exactly as it stands, with whatever data it is already bound to.
    ''' </summary>
    Public Shared Sub ExportToData(ByVal RepeaterSource As System.Web.UI.Control, ByVal FileName As String, Optional ByVal _ExportFormat As ExportFormat = ExportFormat.Excel)
        Dim DataServerPath, openScript, FileWriteName As String
        Dim fileExtension As String
        Dim contentType As String
        ' Only the file extension varies by format. Any value not listed falls back to the Excel
        ' values, so Word gives ".doc" and anything unknown gives ".xls".
        Select Case _ExportFormat
            Case ExportFormat.Excel
                fileExtension = ".xls"
                contentType = "application/ms-excel"
            Case ExportFormat.Word
                fileExtension = ".doc"
                contentType = "application/ms-word"
            Case ExportFormat.Text
                fileExtension = ".txt"
                contentType = "application/ms-txt"
            Case ExportFormat.Html
                fileExtension = ".htm"
                contentType = "application/ms-html"
            Case Else
                fileExtension = ".xls"
                contentType = "application/ms-excel"
        End Select
        Dim tw As New StringWriter()
        Dim hw As New HtmlTextWriter(tw)
        RepeaterSource.RenderControl(hw)
        ' Produces a name such as Report_<14-digit timestamp>_<32 hex digits>.xls. The "N" GUID
        ' format has no hyphens, so two exports in the same second still get different names.
        FileWriteName = FileName & "_" & Now.ToString("yyyyMMddHHmmss") & "_" & System.Guid.NewGuid().ToString("N") & fileExtension
        ' MapPath("../") resolves against the folder of the current request, so the page's
        ' location decides where the file lands. The common/tmp folder must already exist, or the
        ' FileStream constructor throws.
        DataServerPath = Current.Server.MapPath("../") & "/common/tmp/" & FileWriteName
        ' CreateNew throws an IOException instead of overwriting if a file with this name already
        ' exists.
        Dim myFileStream As New FileStream(DataServerPath, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)
        Dim sw As New StreamWriter(myFileStream, System.Text.Encoding.UTF8)
        ' Every format gets the same HTML wrapper and an Excel UTF-8 meta tag. Office can open
        ' HTML saved under .xls or .doc.
        sw.Write("<html><head><meta http-equiv=Content-Type content=""application/ms-excel; charset=utf-8""></head><body>" & tw.ToString() & "</body></html>")
        ' Closing the writer flushes the buffered text before the underlying stream is closed.
        sw.Close()
        myFileStream.Close()
        openScript = "<script language='javascript'>" & vbCr
        openScript = openScript & "window.open('../common/exportwindow.aspx?name=" & FileWriteName & "','','height=200,width=500,resizable=yes,scrollbars=yes,status=no,toolbar=no,menubar=no,location=no');" & vbCr
        openScript = openScript & "</script>"
        ' ClientScriptManager ignores a second block with the same type and key, so only the first
        ' export registered during a request opens a window.
        RepeaterSource.Page.ClientScript.RegisterClientScriptBlock(GetType(String), "SaveReport", openScript)

    End Sub
    ''' <summary>
    ''' Builds a temporary DataGrid from the source grid's column list. Hyperlink columns become
    ''' plain bound columns that show their DataTextField, so links export as text. Bound columns
    ''' with a DataField are copied. Every other column type is left out.
    ''' </summary>
    Public Shared Sub ExportGridToData(ByVal Dv As DataView, ByVal DataGridSource As Belneren.Web.UI.WebControls.iDataGrid, ByVal FileName As String, Optional ByVal _ExportFormat As ExportFormat = ExportFormat.Excel)
        Dim _NewDataGrid As New DataGrid
        _NewDataGrid.AutoGenerateColumns = False
        ' Adds the text cell formatting from DG_ItemDataBound to each row as the temporary grid
        ' binds.
        AddHandler _NewDataGrid.ItemDataBound, AddressOf DG_ItemDataBound
        For Each c As DataGridColumn In DataGridSource.Columns
            If TypeOf c Is HyperLinkColumn Then
                Dim _NewBoundColumn As New BoundColumn
                _NewBoundColumn.DataField = CType(c, HyperLinkColumn).DataTextField
                _NewBoundColumn.HeaderText = c.HeaderText
                _NewDataGrid.Columns.Add(_NewBoundColumn)
            ElseIf TypeOf c Is BoundColumn AndAlso CType(c, BoundColumn).DataField <> "" Then
                Dim _NewBoundColumn As New BoundColumn
                _NewBoundColumn.DataField = CType(c, BoundColumn).DataField
                _NewBoundColumn.HeaderText = c.HeaderText
                _NewDataGrid.Columns.Add(_NewBoundColumn)
            End If
        Next

        ' The new grid keeps DataGrid's default of no paging, so every row in the view is
        ' rendered, not just the source grid's current page.
        _NewDataGrid.DataSource = Dv
        _NewDataGrid.DataBind()

        Dim DataServerPath, openScript, FileWriteName As String
        Dim fileExtension As String
        Dim contentType As String
        Select Case _ExportFormat
            Case ExportFormat.Excel
                fileExtension = ".xls"
                contentType = "application/ms-excel"
            Case ExportFormat.Word
                fileExtension = ".doc"
                contentType = "application/ms-word"
            Case ExportFormat.Text
                fileExtension = ".txt"
                contentType = "application/ms-txt"
            Case ExportFormat.Html
                fileExtension = ".htm"
                contentType = "application/ms-html"
            Case Else
                fileExtension = ".xls"
                contentType = "application/ms-excel"
        End Select
        Dim tw As New StringWriter()
        Dim hw As New HtmlTextWriter(tw)
        _NewDataGrid.RenderControl(hw)
        FileWriteName = FileName & "_" & Now.ToString("yyyyMMddHHmmss") & "_" & System.Guid.NewGuid().ToString("N") & fileExtension
        DataServerPath = Current.Server.MapPath("../") & "/common/tmp/" & FileWriteName
        Dim myFileStream As New FileStream(DataServerPath, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)
        Dim sw As New StreamWriter(myFileStream, System.Text.Encoding.UTF8)
        sw.Write("<html><head><meta http-equiv=Content-Type content=""application/ms-excel; charset=utf-8""></head><body>" & tw.ToString() & "</body></html>")
        sw.Close()
        myFileStream.Close()
        openScript = "<script language='javascript'>" & vbCr
        openScript = openScript & "window.open('../common/exportwindow.aspx?name=" & FileWriteName & "','','height=200,width=500,resizable=yes,scrollbars=yes,status=no,toolbar=no,menubar=no,location=no');" & vbCr
        openScript = openScript & "</script>"
        DataGridSource.Page.ClientScript.RegisterClientScriptBlock(GetType(String), "SaveReport", openScript)
        _NewDataGrid.Dispose()

    End Sub
    ''' <summary>
    ''' Unlike the iDataGrid overload, this one changes the caller's grid itself: it turns paging
    ''' off, attaches the handler and rebinds. At the end it disposes both the grid and the view, so
    ''' the caller should not use either afterwards.
    ''' </summary>
    Public Shared Sub ExportGridToData(ByVal OwnerPage As Page, ByVal Dv As DataView, ByVal DataGridSource As DataGrid, ByVal FileName As String, Optional ByVal _ExportFormat As ExportFormat = ExportFormat.Excel)

        ' With auto-generation off, only the grid's declared columns are rendered.
        DataGridSource.AutoGenerateColumns = False

        DataGridSource.AllowPaging = False
        AddHandler DataGridSource.ItemDataBound, AddressOf DG_ItemDataBound
        DataGridSource.DataSource = Dv
        DataGridSource.DataBind()
        ' DataBind has already built the grid items from the view, so the view can be disposed
        ' before rendering.
        Dv.Dispose()
        Dim DataServerPath, openScript, FileWriteName As String
        Dim fileExtension As String
        Dim contentType As String
        Select Case _ExportFormat
            Case ExportFormat.Excel
                fileExtension = ".xls"
                contentType = "application/ms-excel"
            Case ExportFormat.Word
                fileExtension = ".doc"
                contentType = "application/ms-word"
            Case ExportFormat.Text
                fileExtension = ".txt"
                contentType = "application/ms-txt"
            Case ExportFormat.Html
                fileExtension = ".htm"
                contentType = "application/ms-html"
            Case Else
                fileExtension = ".xls"
                contentType = "application/ms-excel"
        End Select
        Dim tw As New StringWriter()
        Dim hw As New HtmlTextWriter(tw)
        DataGridSource.RenderControl(hw)
        FileWriteName = FileName & "_" & Now.ToString("yyyyMMddHHmmss") & "_" & System.Guid.NewGuid().ToString("N") & fileExtension
        DataServerPath = Current.Server.MapPath("../") & "/common/tmp/" & FileWriteName
        Dim myFileStream As New FileStream(DataServerPath, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)
        Dim sw As New StreamWriter(myFileStream, System.Text.Encoding.UTF8)
        sw.Write("<html><head><meta http-equiv=Content-Type content=""application/ms-excel; charset=utf-8""></head><body>" & tw.ToString() & "</body></html>")
        sw.Close()
        myFileStream.Close()
        openScript = "<script language='javascript'>" & vbCr
        openScript = openScript & "window.open('../common/exportwindow.aspx?name=" & FileWriteName & "','','height=200,width=500,resizable=yes,scrollbars=yes,status=no,toolbar=no,menubar=no,location=no');" & vbCr
        openScript = openScript & "</script>"
        ' The script goes to the supplied page rather than to the grid's Page property.
        OwnerPage.ClientScript.RegisterClientScriptBlock(GetType(String), "SaveReport", openScript)
        DataGridSource.Dispose()
    End Sub
    ''' <summary>
    ''' For header, item and alternating item rows, gives every non-blank cell the Excel number
    ''' format "@" so Excel treats the value as text. For example, "007" stays "007" instead of
    ''' becoming 7. Footer, pager and separator rows are left as they are.
    ''' </summary>
    Private Shared Sub DG_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim xTC As System.Web.UI.WebControls.TableCell

        Select Case e.Item.ItemType

            Case ListItemType.Header, ListItemType.Item, ListItemType.AlternatingItem

                For Each xTC In e.Item.Cells

                    ' Cells whose Text is blank after trimming get no style, including cells whose
                    ' content is held in child controls.
                    If Trim(xTC.Text) <> "" Then

                        xTC.Attributes("style") = "vnd.ms-excel.numberformat:@"

                    End If

                Next

        End Select

    End Sub
#End Region

End Class
End Namespace
