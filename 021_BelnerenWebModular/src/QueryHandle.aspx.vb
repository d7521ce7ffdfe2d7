Imports Belneren.Web.DataAccess

''' <summary>
''' 欄位的查詢來源 QueryHandle.aspx?gid=&amp;fid=(apfield.DDLConditions、datavalued、datatextd;changeby欄位值隨網址):
''' iDropDownInput以&amp;q=要符合的資料,一行「值[Tab]文字」;iSelectForm(&amp;ctlid=)開成選擇視窗,點選的一筆交回開啟的頁面
''' (BelnerenScript.WebControls.SetSelected)。
''' </summary>
Public Class QueryHandle
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim gid As String = Request.QueryString("gid")
        Dim fid As String = Request.QueryString("fid")
        '查詢條件的欄位(&apfieldtablename=apfieldquery)在apfieldquery,其餘在apfield
        Dim table As String = IIf(Request.QueryString("apfieldtablename") = "apfieldquery", "apfieldquery", "apfield")
        ' Quotes in gid and fid are doubled. The page id comes from ModularService.GetPgid for the
        ' gid.
        Dim field As DataRow() = iXmlProvider.SelectRecordsRunTime(table, ModularService.GetPgid(gid), "gid='" & Replace(gid, "'", "''") & "' and fid='" & Replace(fid, "'", "''") & "'")
        ' An unknown gid/fid pair becomes a 404 whose message names both.
        If field.Length = 0 Then Throw New HttpException(404, gid & "/" & fid)
        Dim valueField As String = field(0)("datavalued")
        Dim textField As String = field(0)("datatextd")
        ' With no text column, the value column is shown as the text too.
        If textField = "" Then textField = valueField
        Dim h As New Hdb
        h.Gid = gid
        ' Table is Nothing and Request.QueryString is FieldsAndValue, so @@x#r@@ tokens take URL
        ' parameters, and a missing one gives "". Line breaks become spaces, and the query is
        ' wrapped as a derived table, for example "select * from (...) ddl_emp" for fid emp.
        Dim sql As String = "select * from (" & h.GetRealSQL(Replace(field(0)("DDLConditions"), vbCrLf, " "), False, Nothing, Request.QueryString) & ") ddl_" & fid
        Dim typed As String = Replace(Request.QueryString("q"), "'", "''")
        ' With q "ab", the value column must start with ab or the text column must contain ab.
        ' Both columns are cast to varchar.
        If typed <> "" Then sql &= " where cast(" & valueField & " as varchar) like '" & typed & "%' or cast(" & textField & " as varchar) like '%" & typed & "%'"
        Dim db As BaseDataProvider = DbSelector.GetDbClass
        Dim dt As DataTable
        Try
            dt = db.GetDataTable(sql)
        Finally
            db.Dispose()
        End Try
        Dim ctlid As String = Request.QueryString("ctlid")
        Dim out As New StringBuilder
        ' With no ctlid, the output is plain text with one "value<Tab>text<LF>" line per row.
        If ctlid = "" Then
            Response.ContentType = "text/plain"
            For Each r As DataRow In dt.Rows
                out.Append(Convert.ToString(r(valueField)) & vbTab & Convert.ToString(r(textField)) & vbLf)
            Next
        Else
            out.Append("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" /><link href=""styles.css"" rel=""stylesheet"" type=""text/css"" /></head><body><table class=""datagrid"">")
            For Each r As DataRow In dt.Rows
                Dim v As String = Convert.ToString(r(valueField)), t As String = Convert.ToString(r(textField))
                ' Each piece is first made a quoted JavaScript string by Js, then the whole
                ' argument list is attribute-encoded for onclick. The visible cells are
                ' HTML-encoded.
                out.Append("<tr><td><a href=""#"" onclick=""window.opener.BelnerenScript.WebControls.SetSelected(" & HttpUtility.HtmlAttributeEncode(Js(ctlid) & "," & Js(v) & "," & Js(t)) & ");window.close();return false;"">" & HttpUtility.HtmlEncode(v) & "</a></td><td>" & HttpUtility.HtmlEncode(t) & "</td></tr>")
            Next
            out.Append("</table></body></html>")
        End If
        Response.Write(out.ToString)
        ' Ends the response so that no page markup follows the written output.
        Response.End()
    End Sub

    Private Shared Function Js(ByVal s As String) As String
        ' Backslashes are escaped before quotes, so the backslashes added for quotes are not
        ' doubled. For example, O'Neil becomes 'O\'Neil'.
        Return "'" & Replace(Replace(s, "\", "\\"), "'", "\'") & "'"
    End Function

End Class
