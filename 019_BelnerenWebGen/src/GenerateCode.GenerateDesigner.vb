' Builds the Visual Basic source text of an ASP.NET designer partial class for the page identified
' by _gid, driven by the shared class state _codept (page kind code), _formtype and, for detail
' lookups, _pgid. GenerateDesigner appends in a fixed order: file options and class header, the
' form field, a toolbar field, grid or panel fields, then control fields for each field record
' read from "apfield" in porder order, and finally End Class. Per-record flags (isdisplay,
' isdisplayqr, isquery, codeqr) decide whether a field gets a visible control, a hidden input, a
' second end-prefixed control or a grid-edit control. The codes codeft, codeftg and fieldtype pick
' the control type. For a "17" form page it also reads the detail grid page's fields and that
' table's primary key columns from the database schema.
Imports System.Web
Imports System.Text

Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls

Partial Public Class GenerateCode

#Region " Generate designer "

    Private Function GenerateDesigner() As String

        Dim b As System.Text.StringBuilder = New System.Text.StringBuilder
        ' _d accumulates the whole generated file; every appended declaration ends with vbCrLf so
        ' the next one starts on its own line.
        Dim _d As String

        ' The generated file carries its own Option settings, independent of the options used to
        ' compile this generator.
        _d = "Option Strict Off" & vbCrLf
        _d = _d & "Option Explicit On" & vbCrLf
        ' The class is emitted as Partial under the name in _gid, so these fields merge with any
        ' other partial declaration of that class name, and _gid must therefore be a valid
        ' identifier.
        _d = _d & "Partial Public Class " & _gid & vbCrLf
        ' form1 is declared for every page kind, including "03" and "05", which get almost nothing
        ' else.
        _d = _d & "      Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm" & vbCrLf

        'append designer para button
        Select Case _codept
            ' For these six page codes the toolbar type depends on _formtype; any other _formtype
            ' value, and any _codept not listed in this Select, gets no btn field.
            Case "14", "19", "11", "17", "01", "09"
                If _formtype = "g" Then
                    _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.Business.sMasterGridToolBar" & vbCrLf
                ElseIf _formtype = "f" Then
                    _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.Business.sMasterFormToolBar" & vbCrLf
                ElseIf _formtype = "bg" Then
                    _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.Business.sDetailGridToolBar" & vbCrLf
                ElseIf _formtype = "bf" Then
                    _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.Business.sDetailFormToolBar" & vbCrLf
                End If
            ' A "03" page gets only the batch toolbar: the grid, panel and field sections below
            ' are skipped for "03", so its designer holds form1, btn and End Class.
            Case "03"
                _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.Business.sBatchToolBar" & vbCrLf
            ' "05" declares no toolbar and is also excluded from every later section, so its
            ' designer contains only form1.
            Case "05"
            Case "15"
                ' "15" gets a report toolbar but, unlike "03" and "05", still goes through the
                ' grid and field sections below.
                _d = _d & "      Protected WithEvents btn As Global.Belneren.Web.CrReport.iToolBarCr" & vbCrLf
        End Select

        'append designer report form
        If _codept <> "05" And _codept <> "03" Then

            'append designer para cho gridview
            If _formtype = "g" Then

                ' A "19" grid page uses an editable grid view plus its script manager, helper
                ' panels, update panel and query/export buttons. In ASP.NET a designer field is
                ' filled from the markup control with the same ID, so these names must match the
                ' IDs used in the page markup.
                If _codept = "19" Then
                    _d = _d & "      Protected WithEvents Grid1  As Global.Belneren.Web.UI.WebControls.iEditGridView" & vbCrLf
                    _d = _d & "      Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager" & vbCrLf
                    _d = _d & "      Protected WithEvents iEditGridView_HiddenPanel As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf
                    _d = _d & "      Protected WithEvents iEditGridView_ParentRequest As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf
                    _d = _d & "      Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel" & vbCrLf
                    _d = _d & "      Protected WithEvents QueryBtn As Global.System.Web.UI.WebControls.Button" & vbCrLf
                    _d = _d & "      Protected WithEvents ExportBtn As Global.System.Web.UI.WebControls.Button" & vbCrLf
                Else
                    ' Any other page code with form type "g" gets a plain data grid under the same
                    ' field name Grid1.
                    _d = _d & "      Protected WithEvents Grid1  As Global.Belneren.Web.UI.WebControls.iDataGrid" & vbCrLf
                End If

            ElseIf _formtype = "bg" Then

                ' Form type "bg" always gets the plain data grid, whatever the page code.
                _d = _d & "      Protected WithEvents Grid1  As Global.Belneren.Web.UI.WebControls.iDataGrid" & vbCrLf

            ElseIf _formtype = "f" Then

                ' A "17" form page embeds an editable grid too, but its update panel is named
                ' iEditGridView_UpdatePanel1 rather than UpdatePanel1 and no ExportBtn is
                ' declared.
                If _codept = "17" Then
                    _d = _d & "      Protected WithEvents Grid1  As Global.Belneren.Web.UI.WebControls.iEditGridView" & vbCrLf
                    _d = _d & "      Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager" & vbCrLf
                    _d = _d & "      Protected WithEvents iEditGridView_HiddenPanel As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf
                    _d = _d & "      Protected WithEvents iEditGridView_ParentRequest As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf
                    _d = _d & "      Protected WithEvents iEditGridView_UpdatePanel1 As Global.System.Web.UI.UpdatePanel" & vbCrLf
                    _d = _d & "      Protected WithEvents QueryBtn As Global.System.Web.UI.WebControls.Button" & vbCrLf
                End If
                ' Panel1 is declared for every "f" page, after the "17" extras when they apply.
                _d = _d & "      Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf

            ElseIf _formtype = "bf" Then

                ' Form type "bf" gets only Panel1; a _formtype outside g, bg, f and bf gets
                ' neither grid nor panel.
                _d = _d & "      Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel" & vbCrLf

            End If

            'append designer para control grid
            If _codept = "19" Then

                Dim rows() As DataRow
                Dim row As DataRow
                Dim _str As String
                Dim _str_1 As String

                ' Field records for this page are filtered by gid and sorted by porder, so
                ' declarations appear in porder order; with no matching records the loop adds
                ' nothing and only the earlier fields and End Class are emitted.
                rows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

                For Each row In rows

                    ' The indent is written once per record, so only the first declaration of the
                    ' record is indented; Visual Basic ignores leading whitespace, so this affects
                    ' layout only.
                    _d = _d & "      "

                    ' On a "19" page each field can have two controls: _str_1 (the plain fid) for
                    ' the query area and _str (fid plus "_GridViewEdit") for the grid editor.
                    _str = row("fid") + "_GridViewEdit"
                    _str_1 = row("fid")

                    ' The query-area control is gated by isdisplayqr and typed by codeft; a codeft
                    ' value not listed below declares nothing.
                    If row("isdisplayqr") = "1" Then

                        Select Case row("codeft").ToString
                            Case "01" 'text box
                                ' For text boxes, fieldtype picks the variant; a fieldtype outside
                                ' these cases produces no declaration for this control.
                                Select Case row("fieldtype").ToString
                                    Case "string"
                                        _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf

                                        ' A second control named "end" plus fid, of the same type,
                                        ' is added only when the form type is "g", isquery is "1"
                                        ' and codeqr is "02". Example: fid "amt", fieldtype
                                        ' "money" gives "amt" and "endamt", both iTextBoxNumeric.
                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf
                                        End If

                                    ' All four numeric-like field types share the numeric text
                                    ' box.
                                    Case "numeric", "int", "money", "intmoney"
                                        _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf
                                        End If

                                    Case "date"
                                        _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf
                                        End If

                                    Case "month"
                                        _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf
                                        End If
                                End Select
                            Case "02" 'check box
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iCheckBox " & vbCrLf
                            Case "03" 'drop down list
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iDropDownList  " & vbCrLf
                            Case "04" 'radio list
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iRadioButtonList  " & vbCrLf
                            Case "07" 'button
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.System.Web.UI.WebControls.Button  " & vbCrLf
                            Case "08" 'label
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iLabel  " & vbCrLf
                            Case "09" 'listbox
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iListbox  " & vbCrLf
                            Case "11" 'selectform
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iSelectForm  " & vbCrLf
                            Case "12" 'drop down input
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iDropDownInput  " & vbCrLf
                            Case "15" 'select date select
                                _d = _d & "Protected WithEvents " & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iSelectDate  " & vbCrLf
                        End Select
                    End If
                    ' The grid editor check is independent of isdisplayqr, so a record can yield
                    ' two, one or no declarations. Example: fid "name" with isdisplayqr "1",
                    ' codeft "01", fieldtype "string" and isdisplay "1", codeftg "03" gives "name
                    ' As iTextBox" and "name_GridViewEdit As iDropDownList".
                    If row("isdisplay") = "1" Then

                        ' Grid editors are typed by codeftg rather than codeft, and never get an
                        ' end-prefixed partner.
                        Select Case row("codeftg").ToString
                            Case "01" 'text box
                                Select Case row("fieldtype").ToString
                                    Case "string"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf
                                    Case "numeric", "int", "money", "intmoney"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf
                                    Case "date"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf
                                    Case "month"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf
                                End Select
                            Case "02" 'check box
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iCheckBox " & vbCrLf
                            Case "03" 'drop down list
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownList  " & vbCrLf
                            Case "04" 'radio list
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iRadioButtonList  " & vbCrLf
                            Case "07" 'button
                                _d = _d & "Protected WithEvents " & _str & "  As Global.System.Web.UI.WebControls.Button  " & vbCrLf
                            Case "08" 'label
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iLabel  " & vbCrLf
                            Case "09" 'listbox
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iListbox  " & vbCrLf
                            Case "11" 'selectform
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectForm  " & vbCrLf
                            Case "12" 'drop down input
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownInput  " & vbCrLf
                            Case "15" 'select date select
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectDate  " & vbCrLf
                        End Select
                    End If

                Next
            Else

                ' Every page code other than "19" (and not "03"/"05") takes this path, where each
                ' field is declared once under its plain fid.
                Dim rows() As DataRow
                Dim row As DataRow
                Dim _str As String
                Dim _str_1 As String

                rows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

                For Each row In rows

                    _d = _d & "      "

                    ' Both names equal the fid here; _str_1 is used only to build the end-prefixed
                    ' partner names.
                    _str = row("fid")
                    _str_1 = row("fid")

                    ' Displayed fields get a visible control typed by codeft, with the same
                    ' end-partner rule as on "19" pages.
                    If row("isdisplay") = "1" Then

                        Select Case row("codeft").ToString
                            Case "01" 'text box
                                Select Case row("fieldtype").ToString
                                    Case "string"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf
                                        End If

                                    Case "numeric", "int", "money", "intmoney"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf
                                        End If

                                    Case "date"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf
                                        End If

                                    Case "month"
                                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf

                                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                                            _d = _d & "      Protected WithEvents end" & _str_1 & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf
                                        End If
                                End Select
                            Case "02" 'check box
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iCheckBox " & vbCrLf
                            Case "03" 'drop down list
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownList  " & vbCrLf
                            Case "04" 'radio list
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iRadioButtonList  " & vbCrLf
                            Case "07" 'button
                                _d = _d & "Protected WithEvents " & _str & "  As Global.System.Web.UI.WebControls.Button  " & vbCrLf
                            Case "08" 'label
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iLabel  " & vbCrLf
                            Case "09" 'listbox
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iListbox  " & vbCrLf
                            Case "11" 'selectform
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectForm  " & vbCrLf
                            Case "12" 'drop down input
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownInput  " & vbCrLf
                            Case "15" 'select date select
                                _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectDate  " & vbCrLf
                        End Select

                    Else
                        ' A field that is not displayed is still declared, as a hidden input under
                        ' its fid, so the generated class has a member for every field record.
                        _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden  " & vbCrLf

                        ' The end partner for a non-displayed field is also a hidden input, under
                        ' the same form type "g", isquery "1", codeqr "02" condition.
                        If _formtype = "g" And row("isquery") = "1" And row("codeqr") = "02" Then
                            _d = _d & "      Protected WithEvents end" & _str & "  As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden " & vbCrLf
                        End If

                    End If

                Next

                ' rows is cleared before the optional detail-page pass below reuses it.
                rows = Nothing

                ' A "17" form page also declares editors for the fields of its detail grid page.
                ' That page is found through DataAccess.ModularService.GetGid(_pgid, "bg").
                If _codept = "17" And _formtype = "f" Then

                    ' The detail page's gid is looked up from the parent gid _pgid with kind "bg",
                    ' and its field records are read in porder order just like the page's own
                    ' fields.
                    rows = iXmlProvider.SelectRecords("apfield", "gid='" & DataAccess.ModularService.GetGid(_pgid, "bg") & "'", "porder asc")

                    ' The schema of the detail page's table is fetched only for its PrimaryKey
                    ' columns, which decide the _ParentKey declarations below.
                    Dim dbHelper As BaseDataProvider = DbSelector.GetDbClass()
                    Dim dt As DataTable = dbHelper.GetDataTableSchemaOnly(DataAccess.ModularService.GetTableName(DataAccess.ModularService.GetGid(_pgid, "bg")))

                    For Each row In rows

                        _d = _d & "      "

                        ' _str is reset to the plain fid for each record; only displayed fields
                        ' get the suffix.
                        _str = row("fid")

                        If row("isdisplay") = "1" Then

                            ' The "_GridViewEdit" suffix keeps detail grid editor names distinct
                            ' from the plain fid names already declared for the form page's own
                            ' fields.
                            _str = _str + "_GridViewEdit"

                            ' Detail editors are typed by codeft and get no end-prefixed partners,
                            ' unlike the query controls above.
                            Select Case row("codeft").ToString
                                Case "01" 'text box
                                    Select Case row("fieldtype").ToString
                                        Case "string"
                                            _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBox" & vbCrLf
                                        Case "numeric", "int", "money", "intmoney"
                                            _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric" & vbCrLf
                                        Case "date"
                                            _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxDate" & vbCrLf
                                        Case "month"
                                            _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iTextBoxMonth" & vbCrLf
                                    End Select
                                Case "02" 'check box
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iCheckBox " & vbCrLf
                                Case "03" 'drop down list
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownList  " & vbCrLf
                                Case "04" 'radio list
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iRadioButtonList  " & vbCrLf
                                Case "07" 'button
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.System.Web.UI.WebControls.Button  " & vbCrLf
                                Case "08" 'label
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iLabel  " & vbCrLf
                                Case "09" 'listbox
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iListbox  " & vbCrLf
                                Case "11" 'selectform
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectForm  " & vbCrLf
                                Case "12" 'drop down input
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iDropDownInput  " & vbCrLf
                                Case "15" 'select date select
                                    _d = _d & "Protected WithEvents " & _str & "  As Global.Belneren.Web.UI.WebControls.iSelectDate  " & vbCrLf
                            End Select

                        Else

                            ' A non-displayed detail field gets a "_ParentKey" text box only if
                            ' its fid matches a primary key column, compared case-insensitively;
                            ' Exit For stops after the first match. Example: key columns "OrderNo"
                            ' and "LineNo" with hidden fid "orderno" give "orderno_ParentKey As
                            ' iTextBox". Hidden non-key fields, or a table with no primary key,
                            ' declare nothing.
                            For Each column As DataColumn In dt.PrimaryKey
                                If column.ColumnName.ToLower = _str.ToLower Then
                                    _d = _d & "Protected WithEvents " & _str & "_ParentKey  As Global.Belneren.Web.UI.WebControls.iTextBox  " & vbCrLf
                                    Exit For
                                End If
                            Next
                        End If

                    Next

                End If

            End If

        End If

        ' Every path, including "03" and "05", reaches this line, so the generated class is always
        ' closed.
        _d = _d & "End Class" & vbCrLf

        ' The finished source is only returned here; writing it anywhere is up to the caller.
        Return _d

    End Function

#End Region
End Class
