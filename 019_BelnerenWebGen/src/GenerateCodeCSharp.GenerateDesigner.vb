' Builds the C# source of a designer partial class for a generated web page, as a single string: a
' namespace named by _pid, a partial class named by _gid, and one protected field per server
' control the page is expected to contain. The shared fields _codept and _formtype pick the
' toolbar and the grid or panel members. Per-field metadata rows, read through iXmlProvider from
' "apfield" or "apfieldquery" and filtered by gid, decide which input controls are declared. For
' _codept "17" with form type "f", it also reads the "bg" group's fields and that table's
' primary-key schema from the database. The method reads _pid, _gid, _pgid, _codept and _formtype,
' so they must be set before it is called.
Imports System.Text

Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business.BusinessService

Partial Public Class GenerateCodeCSharp




#Region "designer.cs"

    ''' <summary>
    ''' Builds the result by plain string concatenation into _code, so the order of the appends is
    ''' the order of the declarations in the generated class. Each field declaration must name a
    ''' control ID that exists in the page markup, because ASP.NET binds designer fields to controls
    ''' by matching names.
    ''' </summary>
    Private Function GenerateDesigner() As String
        Dim sb As New StringBuilder
        Dim _code As String
        ' The namespace brace and the class brace opened here are closed by the two appends at the
        ' end. Every branch in between only appends member lines, so the generated braces stay
        ' balanced whatever path is taken.
        _code = "namespace " & _pid & "{" & vbCrLf
        _code += "public partial class " & _gid & "{" & vbCrLf
        ' form1 is declared for every code and form-type combination, before any branching.
        _code += "      protected global::System.Web.UI.HtmlControls.HtmlForm form1;" & vbCrLf

        ' Chooses the type of the single toolbar field "btn". For the six listed codes the type
        ' depends on _formtype ("g", "f", "bg", "bf"); any other _formtype value declares no btn.
        ' Codes "03", "05" and "15" get a fixed toolbar type whatever the form type is, and all
        ' remaining codes, "08" included, declare no btn at all.
        Select Case _codept
            Case "14", "19", "11", "17", "01", "09"
                If _formtype = "g" Then
                    _code += "      protected global::Belneren.Web.Business.sMasterGridToolBar btn;" & vbCrLf
                ElseIf _formtype = "f" Then
                    _code += "      protected global::Belneren.Web.Business.sMasterFormToolBar btn;" & vbCrLf
                ElseIf _formtype = "bg" Then
                    _code += "      protected global::Belneren.Web.Business.sDetailGridToolBar btn;" & vbCrLf
                ElseIf _formtype = "bf" Then
                    _code += "      protected global::Belneren.Web.Business.sDetailFormToolBar btn;" & vbCrLf
                End If

            Case "03"
                _code += "      protected global::Belneren.Web.Business.sBatchToolBar btn;" & vbCrLf
            Case "05"
                _code += "      protected global::Belneren.Web.UI.WebControls.iReportToolBar btn;" & vbCrLf
            Case "15"
                _code += "      protected global::Belneren.Web.CrReport.ToolBarCR btn;" & vbCrLf
            Case Else

        End Select
        ' Splits the generation into two families. Every code except "05", "03", "15" and "08"
        ' declares grid or panel members plus per-field editors from "apfield". Those four codes
        ' declare only query controls from "apfieldquery". The ElseIf below tests exactly the
        ' complement of this condition, so exactly one of the two branches runs.
        If _codept <> "05" And _codept <> "03" And _codept <> "15" And _codept <> "08" Then
            If _formtype = "g" Then

                ' Code "19" grid pages declare Grid1 as an iEditGridView, together with a
                ' ScriptManager, two iPanel members, an UpdatePanel and the QueryBtn and ExportBtn
                ' buttons. Every other "g" page gets a plain iDataGrid Grid1.
                If _codept = "19" Then
                    _code += "      protected  global::Belneren.Web.UI.WebControls.iEditGridView Grid1;" & vbCrLf
                    _code += "      protected  global::System.Web.UI.ScriptManager ScriptManager1;" & vbCrLf
                    _code += "      protected  global::Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;" & vbCrLf
                    _code += "      protected  global::Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;" & vbCrLf
                    _code += "      protected  global::System.Web.UI.UpdatePanel UpdatePanel1;" & vbCrLf
                    _code += "      protected  global::System.Web.UI.WebControls.Button QueryBtn;" & vbCrLf
                    _code += "      protected  global::System.Web.UI.WebControls.Button ExportBtn;" & vbCrLf
                Else
                    _code += "      protected  global::Belneren.Web.UI.WebControls.iDataGrid Grid1;" & vbCrLf
                End If
            ElseIf _formtype = "bg" Then
                _code += "      protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;" & vbCrLf
            ElseIf _formtype = "f" Then
                ' Code "17" form pages get the same edit-grid members as code "19", but the
                ' UpdatePanel is named iEditGridView_UpdatePanel1 and there is no ExportBtn. These
                ' names must match the IDs used in the page markup. Panel1 is appended for every
                ' "f" page, "17" or not.
                If _codept = "17" Then
                    _code += "      protected global::Belneren.Web.UI.WebControls.iEditGridView Grid1;" & vbCrLf
                    _code += "      protected global::System.Web.UI.ScriptManager ScriptManager1;" & vbCrLf
                    _code += "      protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;" & vbCrLf
                    _code += "      protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;" & vbCrLf
                    _code += "      protected global::System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;" & vbCrLf
                    _code += "      protected global::System.Web.UI.WebControls.Button QueryBtn;" & vbCrLf
                End If
                _code += "      protected global::Belneren.Web.UI.WebControls.iPanel Panel1;" & vbCrLf

            ElseIf _formtype = "bf" Then
                _code += "      protected global::Belneren.Web.UI.WebControls.iPanel Panel1;" & vbCrLf
            End If

            ' For code "19", one field row can produce two controls. A query control named by fid
            ' is declared when isdisplayqr is "1". An in-grid editor named fid + "_GridViewEdit"
            ' is declared when isdisplay is "1". Example: fid "amount" with fieldtype "money",
            ' codeft "01" and codeftg "01" declares both iTextBoxNumeric amount and
            ' iTextBoxNumeric amount_GridViewEdit.
            If _codept = "19" Then
                ' The rows are sorted by porder ascending, so the declarations follow the
                ' configured field order. The filter expression is built from _gid.
                Dim drs As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

                For Each dr As DataRow In drs
                    ' This indent is appended before any test. A row that yields no declaration
                    ' therefore leaves only whitespace behind. Extra declarations for the same row
                    ' supply their own leading spaces.
                    _code += "      "

                    Dim s1 As String = dr("fid") + "_GridViewEdit"
                    Dim _fid As String = dr("fid")
                    ' When isdisplayqr is "1", codeft picks a visible query control. Otherwise a
                    ' hidden input is declared, but only when isquery is "1". A row with neither
                    ' flag set gets no query-side member.
                    If dr("isdisplayqr") = "1" Then
                        Select Case dr("codeft").ToString()
                            Case "01"
                                ' For codeft "01", the concrete textbox type depends on fieldtype.
                                ' A fieldtype outside the four cases declares nothing for this
                                ' row, and neither does a codeft value that is not listed.
                                Select Case dr("fieldtype").ToString()
                                    Case "string"
                                        _code += "protected  global::Belneren.Web.UI.WebControls.iTextBox " & _fid & ";" & vbCrLf
                                        ' Declares the second control of a range query. It is
                                        ' added only on "g" pages, and only when the field is
                                        ' queryable with codeqr "02". It is named "end" + fid. For
                                        ' example, a date field "billdate" declares both billdate
                                        ' and endbilldate.
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected  global::Belneren.Web.UI.WebControls.iTextBox end" & _fid & ";" & vbCrLf
                                        End If
                                    Case "numeric", "int", "money", "intmoney"

                                        _code += "protected  global::Belneren.Web.UI.WebControls.iTextBoxNumeric " & _fid & ";" & vbCrLf
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected  global::Belneren.Web.UI.WebControls.iTextBoxNumeric end" & _fid & ";" & vbCrLf
                                        End If

                                    Case "date"

                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate " & _fid & " ;" & vbCrLf

                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected global::Belneren.Web.UI.WebControls.iTextBoxDate end" & _fid & ";" & vbCrLf
                                        End If

                                    Case "month"

                                        _code += "protected  global::Belneren.Web.UI.WebControls.iTextBoxMonth " & _fid & ";" & vbCrLf
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected  global::Belneren.Web.UI.WebControls.iTextBoxMonth end" & _fid & ";" & vbCrLf
                                        End If

                                End Select
                            Case "02"
                                _code += "protected  global::Belneren.Web.UI.WebControls.iCheckBox " & _fid & ";" & vbCrLf
                            Case "03"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownList  " & _fid & "; " & vbCrLf
                            Case "04"
                                _code += "protected global::Belneren.Web.UI.WebControls.iRadioButtonList  " & _fid & "; " & vbCrLf
                            Case "07"
                                _code += "protected global::System.Web.UI.WebControls.Button  " & _fid & "; " & vbCrLf
                            Case "08"
                                _code += "protected global::Belneren.Web.UI.WebControls.iLabel  " & _fid & "; " & vbCrLf
                            Case "09"
                                _code += "protected global::Belneren.Web.UI.WebControls.iListbox  " & _fid & "; " & vbCrLf
                            Case "11"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectForm   " & _fid & ";" & vbCrLf


                            Case "12"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownInput   " & _fid & ";" & vbCrLf
                            Case "15"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & _fid & ";" & vbCrLf
                                ' iSelectDate fields get the same "end" range companion as the
                                ' textbox types, under the same three conditions.
                                If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                    _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & "end" & _fid & ";" & vbCrLf
                                End If

                        End Select
                    ElseIf dr("isquery") = "1" Then

                        ' The hidden input carries the query value of a field that has no visible
                        ' query control. It has no "end" companion here, unlike the hidden inputs
                        ' declared in the non-"19" branch.
                        _code += "protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden   " & _fid & ";" & vbCrLf
                    End If

                    ' The in-grid editor is chosen by codeftg, not codeft, so a field's grid
                    ' editor can be a different control type from its query control. Its name
                    ' always carries the "_GridViewEdit" suffix taken from s1.
                    If dr("isdisplay") = "1" Then
                        Select Case dr("codeftg").ToString()

                            Case "01"
                                Select Case dr("fieldtype").ToString()
                                    Case "string"

                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & s1 & ";" & vbCrLf
                                    Case "numeric", "int", "money", "intmoney"

                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric " & s1 & ";" & vbCrLf
                                    Case "date"

                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate " & s1 & ";" & vbCrLf
                                    Case "month"

                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxMonth " & s1 & ";" & vbCrLf
                                End Select
                            Case "02"
                                _code += "protected  global::Belneren.Web.UI.WebControls.iCheckBox  " & s1 & ";" & vbCrLf
                            Case "03"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownList  " & s1 & "; " & vbCrLf
                            Case "04"
                                _code += "protected global::Belneren.Web.UI.WebControls.iRadioButtonList  " & s1 & "; " & vbCrLf
                            Case "07"
                                _code += "protected global::System.Web.UI.WebControls.Button  " & s1 & "; " & vbCrLf
                            Case "08"
                                _code += "protected global::Belneren.Web.UI.WebControls.iLabel   " & s1 & ";" & vbCrLf
                            Case "09"
                                _code += "protected global::Belneren.Web.UI.WebControls.iListbox  " & s1 & "; " & vbCrLf
                            Case "11"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectForm   " & s1 & ";" & vbCrLf
                            Case "12"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownInput   " & s1 & ";" & vbCrLf
                            Case "15"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & s1 & ";" & vbCrLf
                        End Select
                    End If

                Next

            Else

                ' For all other codes in this family, each row declares one main control named
                ' plainly by fid. That control is a visible one chosen by codeft when isdisplay is
                ' "1", and a hidden input otherwise. Codeft "05" is also accepted here and maps to
                ' a plain iTextBox.
                Dim drs As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

                For Each dr As DataRow In drs
                    _code += "      "
                    Dim s1 As String = dr("fid")
                    Dim _fid As String = dr("fid")
                    If dr("isdisplay") = "1" Then
                        Select Case dr("codeft").ToString()
                            Case "01"
                                Select Case dr("fieldtype").ToString()
                                    Case "string"
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & _fid & ";" & vbCrLf
                                        ' The same range rule applies here: only "g" pages with
                                        ' isquery "1" and codeqr "02" get the "end" + fid
                                        ' companion.
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected  global::Belneren.Web.UI.WebControls.iTextBox end" & _fid & ";" & vbCrLf
                                        End If
                                    Case "numeric", "int", "money", "intmoney"
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric " & _fid & ";" & vbCrLf
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric end" & _fid & ";" & vbCrLf
                                        End If

                                    Case "date"
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate " & _fid & ";" & vbCrLf
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected global::Belneren.Web.UI.WebControls.iTextBoxDate end" & _fid & ";" & vbCrLf
                                        End If

                                    Case "month"
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxMonth " & _fid & ";" & vbCrLf
                                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                            _code += "      protected global::Belneren.Web.UI.WebControls.iTextBoxMonth end" & _fid & ";" & vbCrLf
                                        End If

                                End Select

                            Case "05"
                                _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & _fid & ";" & vbCrLf
                            Case "02"
                                _code += "protected global::Belneren.Web.UI.WebControls.iCheckBox  " & _fid & ";" & vbCrLf
                            Case "03"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownList   " & _fid & ";" & vbCrLf
                            Case "04"
                                _code += "protected global::Belneren.Web.UI.WebControls.iRadioButtonList  " & _fid & "; " & vbCrLf
                            Case "07"
                                _code += "protected global::System.Web.UI.WebControls.Button   " & _fid & ";" & vbCrLf
                            Case "08"
                                _code += "protected global::Belneren.Web.UI.WebControls.iLabel   " & _fid & ";" & vbCrLf
                            Case "09"
                                _code += "protected global::Belneren.Web.UI.WebControls.iListbox   " & _fid & ";" & vbCrLf
                            Case "11"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectForm   " & _fid & ";" & vbCrLf

                            Case "12"
                                _code += "protected global::Belneren.Web.UI.WebControls.iDropDownInput   " & _fid & ";" & vbCrLf
                            Case "15"
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & _fid & ";" & vbCrLf
                                If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then
                                    _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & "end" & _fid & ";" & vbCrLf
                                End If

                        End Select

                    Else


                        ' Every non-displayed field is declared as a hidden input, whatever its
                        ' isquery value. The range companion below is hidden too, so a hidden
                        ' range field still gets both a start member and an end member.
                        _code += "protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden   " & _fid & ";" & vbCrLf
                        If _formtype = "g" And dr("isquery") = "1" And dr("codeqr") = "02" Then

                            _code += "      protected  global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden end" & _fid & ";" & vbCrLf

                        End If
                    End If
                Next
                ' Code "17" form pages also declare the members of a child grid. The child group
                ' id comes from ModularService.GetGid(_pgid, "bg"). Its field rows and its table
                ' name are both resolved from that id, so the field list and the key schema refer
                ' to the same group. drss stays Nothing for every other page.
                Dim drss As DataRow() = Nothing
                If _codept = "17" And _formtype = "f" Then
                    drss = iXmlProvider.SelectRecords("apfield", "gid='" & ModularService.GetGid(_pgid, "bg") & "'", "porder asc")
                    ' DbSelector.GetDbClass supplies the data provider used only for the schema
                    ' read below.
                    Dim dbprovider As BaseDataProvider = DbSelector.GetDbClass
                    Dim dtt As DataTable
                    ' Reads only the table's schema, with no data rows. Its PrimaryKey columns
                    ' decide which non-displayed child fields still need a member.
                    dtt = dbprovider.GetDataTableSchemaOnly(ModularService.GetTableName(ModularService.GetGid(_pgid, "bg")))
                    'bg
                    For Each dr As DataRow In drss
                        ' As in the loops above, the indent is written before the tests, so a
                        ' non-displayed, non-key child field leaves only whitespace behind.
                        _code += "      "
                        Dim s1 As String = dr("fid")
                        ' Displayed child fields get the "_GridViewEdit" suffix and an editor
                        ' chosen by codeft. The suffix is added only inside this branch, so the
                        ' key check in the Else branch compares the bare fid.
                        If dr("isdisplay") = "1" Then
                            s1 += "_GridViewEdit"

                            Select Case dr("codeft").ToString()
                                Case "01"
                                    Select Case dr("fieldtype").ToString()
                                        Case "string"
                                            _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & s1 & ";" & vbCrLf
                                        Case "numeric", "int", "money", "intmoney"
                                            _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric " & s1 & ";" & vbCrLf
                                        Case "date"
                                            _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate " & s1 & ";" & vbCrLf
                                        Case "month"
                                            _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxMonth " & s1 & ";" & vbCrLf
                                    End Select

                                Case "02"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iCheckBox " & s1 & ";" & vbCrLf
                                Case "03"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iDropDownList " & s1 & ";" & vbCrLf
                                Case "04"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iRadioButtonList " & s1 & ";" & vbCrLf
                                Case "05"

                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & s1 & ";" & vbCrLf
                                Case "07"
                                    _code += "protected global::System.Web.UI.WebControls.Button " & s1 & ";" & vbCrLf
                                Case "08"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iLabel " & s1 & "; " & vbCrLf
                                Case "09"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iListbox " & s1 & ";" & vbCrLf
                                Case "11"

                                    _code += "protected global::Belneren.Web.UI.WebControls.iSelectForm  " & s1 & ";" & vbCrLf

                                Case "12"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iDropDownInput " & s1 & ";" & vbCrLf
                                Case "15"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate  " & s1 & ";" & vbCrLf
                            End Select
                        Else
                            ' A non-displayed child field is declared only if it is a primary-key
                            ' column of the child table. It is then declared as an iTextBox named
                            ' fid + "_ParentKey". Other hidden child fields declare nothing. If
                            ' the table has no primary key, no _ParentKey member is produced.
                            For Each dc As DataColumn In dtt.PrimaryKey
                                ' The comparison ignores case, so a metadata fid "OrderId" matches
                                ' a key column "orderid". Exit For stops at the first match, so
                                ' each field yields at most one _ParentKey member.
                                If dc.ColumnName.ToLower = s1.ToLower Then
                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBox  " & s1 & "_ParentKey;" & vbCrLf
                                    Exit For
                                End If
                            Next
                        End If

                    Next
                End If
            End If
        ElseIf _codept = "05" Or _codept = "03" Or _codept = "15" Or _codept = "08" Then
            ' The query-only codes read "apfieldquery" rows whose Isquery is '1', ordered by
            ' porderg. Because every row here is a query field, no separate isquery test follows.
            Dim drr As DataRow() = iXmlProvider.SelectRecords("apfieldquery", "gid='" & _gid & "' and Isquery='1'", "porderg")
            For Each dr As DataRow In drr
                Dim _fid As String = dr("fid")
                If dr("isdisplayqr") = "1" Then
                    Select Case dr("codeft").ToString()
                        Case "01"
                            Select Case dr("fieldtype").ToString()
                                Case "string"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & _fid & ";" & vbCrLf

                                    ' Unlike the "apfield" branches, here the "end" range
                                    ' companion depends only on codeqr "02". It does not depend on
                                    ' _formtype. For example, a numeric field with codeqr "02"
                                    ' declares both fid and "end" + fid on any of these page
                                    ' types.
                                    If dr("codeqr") = "02" Then
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBox end" & _fid & ";" & vbCrLf
                                    End If
                                Case "numeric", "int", "money", "intmoney"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric " & _fid & ";" & vbCrLf

                                    If dr("codeqr") = "02" Then
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric end" & _fid & ";" & vbCrLf
                                    End If
                                Case "date"
                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate " & _fid & ";" & vbCrLf

                                    If dr("codeqr") = "02" Then
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxDate end" & _fid & ";" & vbCrLf
                                    End If
                                Case "month"

                                    _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxMonth " & _fid & ";" & vbCrLf
                                    If dr("codeqr") = "02" Then
                                        _code += "protected global::Belneren.Web.UI.WebControls.iTextBoxMonth end" & _fid & ";" & vbCrLf
                                    End If

                            End Select

                        ' Codeft "05" maps to a plain iTextBox here as well. Codes that are not
                        ' listed, within this Select or within the fieldtype Select, declare
                        ' nothing for the row.
                        Case "05"
                            _code += "protected global::Belneren.Web.UI.WebControls.iTextBox " & _fid & ";" & vbCrLf
                        Case "02"
                            _code += "protected global::Belneren.Web.UI.WebControls.iCheckBox  " & _fid & ";" & vbCrLf
                        Case "03"
                            _code += "protected global::Belneren.Web.UI.WebControls.iDropDownList   " & _fid & ";" & vbCrLf
                        Case "04"
                            _code += "protected global::Belneren.Web.UI.WebControls.iRadioButtonList  " & _fid & "; " & vbCrLf
                        Case "07"
                            _code += "protected global::System.Web.UI.WebControls.Button   " & _fid & ";" & vbCrLf
                        Case "08"
                            _code += "protected global::Belneren.Web.UI.WebControls.iLabel   " & _fid & ";" & vbCrLf
                        Case "09"
                            _code += "protected global::Belneren.Web.UI.WebControls.iListbox   " & _fid & ";" & vbCrLf
                        Case "11"
                            _code += "protected global::Belneren.Web.UI.WebControls.iSelectForm   " & _fid & ";" & vbCrLf

                        Case "12"
                            _code += "protected global::Belneren.Web.UI.WebControls.iDropDownInput   " & _fid & ";" & vbCrLf
                        Case "15"
                            _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & _fid & ";" & vbCrLf

                            If dr("codeqr") = "02" Then
                                _code += "protected global::Belneren.Web.UI.WebControls.iSelectDate   " & "end" & _fid & ";" & vbCrLf
                            End If

                    End Select
                Else


                    ' Query fields that are not shown (isdisplayqr other than "1") become hidden
                    ' inputs. No "end" companion is declared for them, even when codeqr is "02".
                    _code += "protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden   " & _fid & ";" & vbCrLf

                End If
            Next
            ' Code "05" adds the iReport1 report control and code "15" adds the CRV1
            ' CrystalReportViewer. Codes "03" and "08" declare nothing beyond btn and their query
            ' fields.
            If _codept = "05" Then
                _code += "protected global::Belneren.Web.UI.WebControls.iReport   iReport1;" & vbCrLf
            End If

            If _codept = "15" Then
                _code += "protected global::CrystalDecisions.Web.CrystalReportViewer CRV1;" & vbCrLf
            End If

        End If

        ' Closes the class and then the namespace that were opened at the start. The closing order
        ' must mirror the opening order.
        _code += "}" & vbCrLf
        _code += "}" & vbCrLf

        Return _code
    End Function


#End Region


End Class
