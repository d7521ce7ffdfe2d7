' Builds the server-side form for the current Gid inside FormTable, picking one of three layouts
' from its apmodelg row: one bordered area, fieldsets arranged by ReportStyle, or a custom HTML
' template. GenerateFormTable is the entry point; it appends to FormAllKeys and FormJason, then
' hands off to GenerateFieldSet or GenerateHTMLForm, and GenerateFieldSet passes each fieldset's
' inner table on to GenerateFormTableArea. Field definitions and tab titles come from apfield and
' apmodelgtab records looked up through iXmlProvider by Pgid and Gid, and field values come from
' the name/value collection passed down every call.
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Belneren.Web
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.HtmlControls

Partial Public Class Hdb
    Implements IDisposable

#Region "GenerateFieldSet"
    ''' <summary>
    ''' Adds one cell spanning colSpan columns to tbRow, puts a fieldset with a legend and an empty
    ''' inner table in it, and lets GenerateFormTableArea fill that table with the fields of TabId.
    ''' </summary>
    Public Sub GenerateFieldSet(ByVal _FieldsAndValue As System.Collections.Specialized.NameValueCollection, ByVal _PgMode As PageMode, ByVal _NewLoad As Boolean, ByVal _btnid As ButtionID, ByVal tbRow As System.Web.UI.WebControls.TableRow, ByVal TabId As String, ByVal colSpan As Integer)
        Dim tableTditem As TableCell = New TableCell
        tableTditem.ColumnSpan = colSpan
        tbRow.Cells.Add(tableTditem)
        Dim fiedset As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("FieldSet")
        Dim Apmodelgtab As DataRow
        ' The two marker tab ids skip the tab lookup, so their fieldsets get an empty legend and
        ' no inline style.
        If TabId = "NOFIELDSET" Then
            Apmodelgtab = Nothing
        ElseIf TabId = "Hidden" Then
            Apmodelgtab = Nothing
        Else
            ' Looked up by Gid plus TabId; when no record matches, the legend stays empty, the
            ' same as the marker ids.
            Apmodelgtab = iXmlProvider.SelectSingleRecordRunTime("apmodelgtab", Pgid, New String() {Gid, TabId})
        End If

        fiedset.Attributes("class") = "fieldset"

        Dim title As String = ""
        Dim Style As String = ""

        If Apmodelgtab IsNot Nothing = True Then
            title = IIf(IsDBNull(Apmodelgtab.Item("tabtitle")), "", Apmodelgtab.Item("tabtitle"))
            Style = IIf(IsDBNull(Apmodelgtab.Item("tabstyle")), "", Apmodelgtab.Item("tabstyle"))
            fiedset.Attributes("Style") = Style
        End If

        Dim HtmlLegend As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("legend")
        HtmlLegend.InnerText = title
        fiedset.Controls.Add(HtmlLegend)
        Dim FieldTable As Table = New Table
        fiedset.Controls.Add(FieldTable)
        tableTditem.Controls.Add(fiedset)
        ' The True flag is passed only from here; the plain bordered layout calls
        ' GenerateFormTableArea with False and an empty tab id.
        GenerateFormTableArea(_FieldsAndValue, _PgMode, _NewLoad, _btnid, FieldTable, TabId, True)
    End Sub
#End Region
#Region "GenerateFormTable"
    ''' <summary>
    ''' Entry point: the apmodelg record for Gid decides the layout, and the client scripts built
    ''' along the way are registered on FormTable's page.
    ''' </summary>
    Public Sub GenerateFormTable(ByVal _FieldsAndValue As System.Collections.Specialized.NameValueCollection, ByVal _PgMode As PageMode, ByVal _NewLoad As Boolean, ByVal _btnid As ButtionID)
        Dim Apmodelg As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)

        If Apmodelg Is Nothing Then
            ' A Gid with no apmodelg record cannot be laid out, so the page fails here before any
            ' control is added.
            Throw New Exception("Unable to find " & Gid & " in apmodelg table")
        End If

        Dim TableName As String = ModularService.GetTableName(Gid)

        Dim dalInstance As BaseDataProvider = DbSelector.GetDbClass()

        Dim schemaTable As DataTable = dalInstance.GetDataTableSchemaOnly(TableName)
        Dim dcol As DataColumn
        ' Each primary key column is appended lower-cased with a trailing semicolon, e.g. keys ID
        ' and Code add "id;code;" to whatever FormAllKeys already holds.
        For Each dcol In schemaTable.PrimaryKey
            FormAllKeys = FormAllKeys & dcol.ColumnName.ToLower & ";"
        Next
        schemaTable.Dispose()

        dalInstance.Disconnect()
        dalInstance.Dispose()

        If _PgMode = PageMode.Add Then
            ' The key list is exposed to the browser only when adding a record.
            FormTable.Page.ClientScript.RegisterClientScriptBlock(GetType(String), "All_Check_Key", "var Belneren_Web_WebControls_AllKeys='" & FormAllKeys & "';", True)
        End If

        ' Only accumulated here; FormJason is emitted at the end of this method for certain CodePT
        ' values.
        FormJason = FormJason & "BelnerenScript_PageJason.TableName='" & TableName & "';BelnerenScript_PageJason.DataSchema='" & Gid & "';"
        Dim document As String = IIf(IsDBNull(Apmodelg.Item("document")), "", Apmodelg.Item("document"))

        ' An empty or null document column selects the table layouts; any text selects the HTML
        ' template path.
        If String.IsNullOrEmpty(document) Then
            Dim ReportStyle As String = IIf(IsDBNull(Apmodelg.Item("ReportStyle")), "0", Apmodelg.Item("ReportStyle"))
            ' A null ReportStyle counts as "0", so both null and "" give the single bordered area
            ' with no fieldsets.
            If ReportStyle = "0" Or ReportStyle = "" Then
                FormTable.GridLines = GridLines.Both
                FormTable.Attributes("bordercolor") = "#666666"
                FormTable.BorderWidth = Unit.Pixel(1)
                FormTable.BorderStyle = BorderStyle.Solid
                FormTable.BorderColor = System.Drawing.Color.FromName("#666666")
                GenerateFormTableArea(_FieldsAndValue, _PgMode, _NewLoad, _btnid, FormTable, "", False)
            Else
                Dim apmodelgtab As DataRow() = iXmlProvider.SelectRecordsRunTime("apmodelgtab", Pgid, "gid='" & Gid & "'")
                ' Excludes every tab configured for this Gid, e.g. tabs 100 and 200 give "gid='G1'
                ' and tabid<>'100' and tabid<>'200'", leaving only fields outside those tabs.
                Dim where As String = "gid='" & Gid & "'"
                For Each r As DataRow In apmodelgtab
                    where = where & " and tabid<>'" & r.Item("tabid").ToString() & "'"
                Next

                Dim ColSpan As Integer = 1
                FormTable.BorderColor = System.Drawing.Color.Transparent
                FormTable.BorderStyle = BorderStyle.None
                FormTable.BorderWidth = Unit.Pixel(0)
                FormTable.GridLines = GridLines.None

                FormTable.CellPadding = 5
                FormTable.CellSpacing = 5

                ' ColSpan is the width of the full-width rows added outside the tab layout; styles
                ' 2, 3 and 4 put two fieldsets side by side in some row, so those rows span 2. Any
                ' other style keeps 1.
                Select Case ReportStyle
                    Case "1", "5"
                        ColSpan = 1
                    Case "2", "3", "4"
                        ColSpan = 2
                End Select

                ' Fields outside the tabs with isdisplay '0' go into a row hidden by CSS, so they
                ' are rendered but not shown.
                Dim apfield As DataRow() = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, where & " and isdisplay='0'")
                If apfield.Length > 0 Then
                    Dim tableTr As TableRow = New TableRow
                    tableTr.Style.Add("display", "none")
                    FormTable.Rows.Add(tableTr)
                    GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "Hidden", ColSpan)
                End If


                ' Each layout places fixed tab ids 100, 200 and 300; a ReportStyle not listed here
                ' adds no tab rows, leaving only the rows built before and after this block.
                Select Case ReportStyle
                    Case "1"  '1:1/2+1/2 上下
                        Dim tableTr As TableRow = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "100", 1)

                        tableTr = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "200", 1)
                    Case "2"  '1:1/2+1/2 上一下二
                        Dim tableTr As TableRow = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "100", 2)

                        tableTr = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "200", 1)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "300", 1)
                    Case "3"  '1/2+1/2:1 上二下一
                        Dim tableTr As TableRow = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "100", 1)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "200", 1)

                        tableTr = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "300", 2)
                    Case "4" '1/2+1/2
                        Dim tableTr As TableRow = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "100", 1)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "200", 1)
                    Case "5"  '1:1:1 上中下
                        Dim tableTr As TableRow = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "100", 1)

                        tableTr = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "200", 1)

                        tableTr = New TableRow
                        FormTable.Rows.Add(tableTr)
                        GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "300", 1)
                End Select

                apmodelgtab = Nothing
                ' The tab-record variable is reused to hold apfield rows: fields outside the tabs
                ' with isdisplay '1'.
                apmodelgtab = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, where & " and isdisplay='1'")
                If apmodelgtab.Length > 0 Then
                    Dim tableTr As TableRow = New TableRow
                    FormTable.Rows.Add(tableTr)
                    ' The marker id gives a fieldset without legend or style for these leftover
                    ' fields.
                    GenerateFieldSet(_FieldsAndValue, _PgMode, _NewLoad, _btnid, tableTr, "NOFIELDSET", ColSpan)
                End If
            End If
        Else
            ' The template path builds its own rows; its empty return value is discarded.
            GenerateHTMLForm(_FieldsAndValue, _PgMode, _NewLoad, _btnid, FormTable, document)
        End If

        If CodePT = "17" Or CodePT = "20" Or CodePT = "12" Then
            ' The collected FormJason script runs at startup only for these three CodePT values;
            ' in other cases it is built but not registered.
            FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "FormJason", FormJason, True)
        End If
    End Sub
#End Region
#Region "GenerateHTMLForm"
    ''' <summary>
    ''' Renders HtmlCustomString into one cell of a new row of AreaTable, replacing field markers
    ''' with titles or text boxes, then adds a hidden row of inputs for the remaining fields.
    ''' </summary>
    Public Function GenerateHTMLForm(ByVal _FieldsAndValue As System.Collections.Specialized.NameValueCollection, ByVal _PgMode As PageMode, ByVal _NewLoad As Boolean, ByVal _btnid As ButtionID, ByVal AreaTable As System.Web.UI.WebControls.Table, ByVal HtmlCustomString As String) As String
        Dim tableRow As TableRow = New TableRow
        AreaTable.Rows.Add(tableRow)
        Dim tableTditem As TableCell = New TableCell
        tableRow.Cells.Add(tableTditem)
        ' The template alternates raw HTML and markers split on "@@", e.g.
        ' "<b>@@name#t@@</b>@@name#r" gives "<b>", "name#t", "</b>", "name#r".
        Dim customStrings As String() = Split(HtmlCustomString, "@@")
        Dim args(1) As Object
        Dim fid As String = ""
        Dim KeyCondition As String = ""
        Dim WhereCondition1 As String = ""
        Dim Apfield As DataRow
        Dim Fname As String
        For Each customString As String In customStrings
            ' The suffix test ignores case, but the field id keeps the case written in the
            ' template.
            If customString.ToLower.EndsWith("#t") Then   'print label
                fid = customString.Substring(0, customString.Length - 2)
                args(0) = fid
                args(1) = Gid
                ' args is reused for every lookup: field id first, then Gid.
                Apfield = iXmlProvider.SelectSingleRecordRunTime("apfield", Pgid, args)
                If Apfield IsNot Nothing Then
                    Fname = iMessage.GetTitle(Apfield.Item("titlekey1"), CStr(Apfield.Item("fname")))
                    Dim Literal_Tital As Literal = New Literal
                    Literal_Tital.Text = Fname
                    tableTditem.Controls.Add(Literal_Tital)
                Else
                    ' An unknown field id in a label marker adds nothing to the cell.
                    Fname = ""
                End If
            ElseIf customString.ToLower.EndsWith("#r") Then
                fid = customString.Substring(0, customString.Length - 2)

                args(0) = fid
                args(1) = Gid

                Apfield = iXmlProvider.SelectSingleRecordRunTime("apfield", Pgid, args)
                If Apfield IsNot Nothing Then
                    Fname = iMessage.GetTitle(Apfield.Item("titlekey1"), CStr(Apfield.Item("fname")))
                    ' The stored fid replaces the template's spelling, so the control ID and value
                    ' key match the apfield record.
                    fid = CStr(Apfield.Item("fid"))
                    ' Fields rendered as text boxes are excluded from the hidden inputs added
                    ' after the loop, so no field id gets two controls.
                    WhereCondition1 = WhereCondition1 & " and fid<>'" & fid & "'"

                    Dim amText As iTextBox = New iTextBox
                    amText.ItemType = iItemType.ItemIsString
                    amText.Width = Unit.Pixel(100)
                    amText.ID = fid
                    amText.Title = Fname
                    ' The value is read by field id; a field with no entry in the collection gets
                    ' no starting text.
                    amText.Text = _FieldsAndValue.Item(fid)
                    tableTditem.Controls.Add(amText)
                End If
            Else
                ' Any piece without a marker is output as-is, unencoded.
                Dim LiteralHtml As Literal = New Literal
                LiteralHtml.Text = customString
                tableTditem.Controls.Add(LiteralHtml)
            End If
        Next

        ' Reuses WhereCondition1, which starts with " and", so it can be appended directly after
        ' the isdisplay test.
        Dim apfieldHidden As DataRow() = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and isdisplay='1' " & WhereCondition1)
        tableRow = New TableRow
        tableRow.Style.Add("display", "none")
        AreaTable.Rows.Add(tableRow)
        tableTditem = New TableCell
        tableRow.Cells.Add(tableTditem)
        For Each r As DataRow In apfieldHidden
            fid = CStr(r.Item("fid"))
            Dim huTextBox As iHtmlInputHidden = New iHtmlInputHidden
            huTextBox.ID = fid
            huTextBox.Value = _FieldsAndValue.Item(fid)
            tableTditem.Controls.Add(huTextBox)
        Next
        ' Always returns an empty string; the output is the controls added to AreaTable.
        Return ""
    End Function
#End Region
End Class
