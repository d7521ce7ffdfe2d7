' Maintains the language-text table aplanguageb through an editable grid that shows one row per
' text key and one column per language listed in aplanguageh, and fills that table from program
' metadata. Page_Load rebuilds the hidden per-language editors on every request, and on first load
' only it adds the matching grid columns and a blank row. getDataSchema and getDataTable pivot
' stored rows into that shape, and BindGrid filters and binds them. The toolbar handler either
' saves grid edits as one record per key and language or exports selected keys to an XML file.
' generateBtn_Click derives keys from a chosen program's model, field, query and help rows and
' writes their texts through insertLanguage.
#Region " Imports "

Imports Belneren.Web
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.WebControls

#End Region
Partial Public Class GEN0208
    Inherits System.Web.UI.Page

    Public PrimaryKeyCount As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '---------------------using multi iEditGridView---------------
        GridView1.Attributes("bordercolor") = "#666666"
        ' The hidden panel holds the editor controls that the grid's bound columns point at by ID,
        ' so they exist on the page without being shown.
        iEditGridView_HiddenPanel.Attributes("style") = "display:none"
        iEditGridView_ParentRequest.Attributes("style") = "display:none"
        GridView1.ButtonItemLayOut.AllowAddNew = True
        GridView1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New") + "(Alt+E)"
        GridView1.ButtonItemLayOut.AllowDelete = True
        GridView1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del") & "(Alt+D)"
        GridView1.ScriptEvents.AddNewRowHandler = "getActiveGrid().AddNewRow();return false;"
        GridView1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow();return false;"

        GridView1.Columns(1).HeaderText = iMessage.GetString("GEN01MODELG_PID")

        Dim exportItem As ItemExport
        Dim intNum As Integer = 1
        ' The textboxes are recreated on every request, numbered lgvalue1, lgvalue2 and so on in
        ' aplanguageh order. The column loop below reads aplanguageh the same way, so the Nth
        ' language column is paired with textbox lgvalueN.
        For Each dr As DataRow In iXmlProvider.SelectRecords("aplanguageh", "")
            Dim ctrl As iTextBox = New iTextBox()

            ctrl.Width = Unit.Pixel(80)
            ctrl.ID = "lgvalue" + intNum.ToString

            iEditGridView_HiddenPanel.Controls.Add(ctrl) 'add default ctrl to HidenPanel

            intNum += 1
        Next

        btn.mItems("Execute").Title = iMessage.GetString("btn_Save")
        btn.mItems("Execute").BackImageUrl = "../common/images/sub2/but-save.gif"
        btn.mItems("Execute").DisabledImageUrl = "../common/images/sub2/but-save-e.gif"
        btn.mItems("Execute").DownImageUrl = "../common/images/sub2/but-save-d.gif"

        exportItem = New ItemExport
        exportItem.AutoPostBack = True
        btn.Items.Add(exportItem)
        ' The dropdowns, the language columns, the SelectType list and the placeholder row are set
        ' up on the first request only.
        If Not IsPostBack Then
            pid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder "), True, iItemType.ItemIsString)
            pid_g.DataBind(iXmlProvider.GetDataView("approcess", "", "porder "), True, iItemType.ItemIsString)
            Pid1.DataBind(iXmlProvider.GetDataView("approcess", "", "porder "), True, iItemType.ItemIsString)
            btn.IsQuery = True
            btn.IsExecute = True
            btn.UserID = Belneren.Web.Business.Business.Userid

            Dim j As Integer = 1
            For Each dr As DataRow In iXmlProvider.SelectRecords("aplanguageh", "")


                Dim ctrl As New iBoundField
                ctrl.ControlType = iControlType.TextBox
                ctrl.ControlID = "lgvalue" + j.ToString
                ' CStr throws on a DBNull field, and the empty Catch blocks let that happen. In
                ' that case the column is still added, just without the value field or header.
                Try
                    ctrl.DataValueField = CStr(dr("lgtype"))
                Catch ex As Exception

                End Try

                ctrl.isDisplay = True
                Try
                    ctrl.HeaderText = CStr(dr("lgname"))
                Catch ex As Exception

                End Try

                ctrl.ItemType = iItemType.ItemIsString
                GridView1.Columns.Add(ctrl)

                j = j + 1
                Try
                    ' Each item's value is an lgtype, and BindGrid uses the chosen value as a
                    ' column name in its row filter.
                    SelectType.Items.Add(New ListItem(CStr(dr("lgname")), CStr(dr("lgtype"))))
                Catch ex As Exception

                End Try

            Next

            ' One blank row is bound so the grid shows an editable line even before any data is
            ' queried.
            Dim dt As DataTable = getDataSchema()

            Dim dr1 As DataRow = dt.NewRow
            dr1("lgkey") = ""
            dr1("pid") = ""
            dt.Rows.Add(dr1)

            GridView1.DataSource = dt
            GridView1.DataBind()
            GridView1.iUpdatePanel = UpdatePanel1
            GridView1.RegisterScript()
            dt.Dispose()
            ' Marks the placeholder as a new row and colours it, the same way BindGrid does when
            ' it has to add a blank row.
            GridView1.Rows(0).Attributes("RowState") = "RowState.Add"
            GridView1.Rows(0).Attributes("bgColor") = "lightgreen"
        End If

    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick

        If btn.ButtonID = iButtonID.Query Then
            BindGrid()
        ElseIf btn.ButtonID = iButtonID.Run Then
            ' The rows edited in the grid (one per key, one column per language) go back to aplanguageb.
            For Each row As DataRow In GridView1.GetDataTable().Rows
                ' A deleted DataRow cannot return its current values, so the key is read from the
                ' Original version. Single quotes are doubled so the key stays inside the filter
                ' literal.
                If row.RowState = DataRowState.Deleted Then
                    iXmlProvider.DeleteRecords("aplanguageb", "lgkey='" & Replace(CStr(row("lgkey", DataRowVersion.Original)), "'", "''") & "'")
                ElseIf CStr(row("lgkey")) <> "" Then
                    For Each lg As DataRow In iXmlProvider.SelectRecords("aplanguageh", "")
                        ' Only languages that are a column of the grid table are written.
                        If row.Table.Columns.Contains(CStr(lg("lgtype"))) Then
                            ' The layout is lgtype, lgkey, text, pid, then four empty slots. This
                            ' matches insertLanguage's order of pgid, gid, fid and tablename.
                            Dim objs() As Object = {lg("lgtype"), row("lgkey"), row(CStr(lg("lgtype"))), IIf(row.Table.Columns.Contains("pid"), row("pid"), Nothing), Nothing, Nothing, Nothing, Nothing}
                            ' The (lgtype, lgkey) pair identifies a stored text, so whether that
                            ' pair already exists decides between adding and updating.
                            If iXmlProvider.SelectSingleRecord("aplanguageb", New Object() {lg("lgtype"), row("lgkey")}) Is Nothing Then
                                iXmlProvider.AddRecord("aplanguageb", objs)
                            Else
                                iXmlProvider.UpdateRecord("aplanguageb", objs)
                            End If
                        End If
                    Next
                End If
            Next
            btn.MsgBox(iMessage.GetString("Save_Success"))
            BindGrid()
        ElseIf LCase(btn.Tag) = "export" Then


            ' For example, delRecord "K1,O'Brien" builds 'K1','O''Brien', and the filter becomes
            ' lgkey in ('K1','O''Brien').
            Dim del As String = ""

            For Each djs As String In Split(Me.Request("delRecord"), ",")

                If del <> "" Then del = del & ","

                del = del & "'" & Replace(djs, "'", "''") & "'"

            Next

            If del <> "" Then
                del = "lgkey in (" & del & ")"


                Dim dt1 As New DataTable("aplanguageb")

                ' Clone copies only the columns of aplanguageb, so ImportRow then adds just the
                ' selected rows with their values.
                dt1 = iXmlProvider.GetDataTable("aplanguageb").Clone()

                For Each dr As DataRow In iXmlProvider.SelectRecords("aplanguageb", del)
                    dt1.ImportRow(dr)
                Next

                Dim ds As New DataSet()

                ds.Tables.Add(dt1)

                ' The schema is written into the file along with the data, so the export can be
                ' read back with its column types.
                ds.WriteXml(iXmlProvider.SavePath + "xmldata/export_language.xml", XmlWriteMode.WriteSchema)

                ds.Dispose()

                DownLoadHp.Visible = True
                DownLoadHp.Text = ""
                DownLoadHp.Target = "_blank"
                DownLoadHp.NavigateUrl = "../xmldata/export_language.xml"
                DownLoadHp.Text = "download"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the empty pivot table: lgkey as the primary key, pid, and one string column for each
    ''' lgtype in aplanguageh. DataColumnCollection.Add throws if two languages share an lgtype
    ''' name.
    ''' </summary>
    Private Function getDataSchema() As DataTable
        Dim dt As New DataTable("getDataSchema1111")

        Dim dc As New DataColumn("lgkey", GetType(String))
        dt.Columns.Add(dc)
        ' The primary key is what allows getDataTable to look rows up with Rows.Find.
        dt.PrimaryKey = New DataColumn() {dc}

        dt.Columns.Add("pid", GetType(String))


        For Each dr1 As DataRow In iXmlProvider.SelectRecords("aplanguageh", "")
            dt.Columns.Add(CStr(dr1("lgtype")), GetType(String))
        Next


        Return dt
    End Function


    ''' <summary>
    ''' Pivots the aplanguageb rows for the selected pid into one row per key. For example, (K1, en,
    ''' "Save") and (K1, de, "Sichern") become one row: lgkey K1, en "Save", de "Sichern".
    ''' </summary>
    Private Function getDataTable() As DataTable
        Dim dt As DataTable = getDataSchema()

        Dim drs() As DataRow = iXmlProvider.SelectRecords("aplanguageb", "pid='" & Replace(pid.iValue, "'", "''") & "'")

        For Each dr As DataRow In drs
            Dim lgtype As String = CStr(dr("lgtype"))

            ' Texts in a language that is no longer in aplanguageh have no column to go into, so
            ' they are skipped.
            If iXmlProvider.SelectSingleRecord("aplanguageh", lgtype) IsNot Nothing Then
                Dim dr1 As DataRow = dt.Rows.Find(dr("lgkey"))

                If dr1 Is Nothing Then
                    dr1 = dt.NewRow


                    ' The first stored row for a key creates its pivot row and supplies its pid.
                    ' Later rows for the same key only fill their own language column.
                    dr1("pid") = dr("pid")
                    dr1("lgkey") = dr("lgkey")
                    dr1(lgtype) = dr("lgvalue")

                    dt.Rows.Add(dr1)
                Else
                    dr1.BeginEdit()
                    dr1(lgtype) = dr("lgvalue")
                    dr1.EndEdit()
                End If

            End If
        Next
        drs = Nothing

        Return dt
    End Function

    Private Sub BindGrid()
        Dim dt As DataTable = getDataTable()

        ' An empty result still gets one blank row, so the user has a line to type into.
        Dim blankAdded As Boolean = (dt.Rows.Count = 0)
        If blankAdded Then
            Dim dr1 As DataRow = dt.NewRow
            dr1("lgkey") = ""
            dr1("pid") = ""
            dt.Rows.Add(dr1)
        End If

        ' For example, LikeKey "btn", language "en" and LikeValue "Sav" give the filter: lgkey
        ' like '%btn%' and [en] like '%Sav%'. The brackets let the language code be used as a
        ' column name.
        Dim filter As String = "lgkey like '%" & Replace(LikeKey.iValue, "'", "''") & "%' and [" & SelectType.iValue & "] like '%" & Replace(LikeValue.iValue, "'", "''") & "%'"
        Dim dv As DataView = dt.DefaultView
        dv.RowFilter = filter

        GridView1.DataSource = dv
        GridView1.DataBind()
        GridView1.iUpdatePanel = UpdatePanel1
        GridView1.RegisterScript()
        ' The filter can hide the blank row (its key is empty, so any non-empty key pattern
        ' rejects it), so the row count is checked before Rows(0) is used.
        If blankAdded AndAlso GridView1.Rows.Count > 0 Then
            GridView1.Rows(0).Attributes("RowState") = "RowState.Add"
            GridView1.Rows(0).Attributes("bgColor") = "lightgreen"
        End If
        dv.Dispose()
        dt.Dispose()
    End Sub

    Private Sub QueryBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QueryBtn.Click
        BindGrid()
    End Sub

    ''' <summary>
    ''' Writes one text under a key for every language in aplanguageh, using the same source text
    ''' for each. A key/language pair that already exists is passed to UpdateRecord, so its stored
    ''' text is replaced with lgvalue.
    ''' </summary>
    Private Sub insertLanguage(ByVal lgkey As String, ByVal lgvalue As String, Optional ByVal _pid As String = "", Optional ByVal tablename As String = "", Optional ByVal _pgid As String = Nothing, Optional ByVal _gid As String = Nothing, Optional ByVal _fid As String = Nothing)

        ' An empty text writes nothing for any language.
        If lgvalue = "" Then Exit Sub

        For Each dr As DataRow In iXmlProvider.SelectRecords("aplanguageh", "")

            ' objs(7) declares eight elements, indexes 0 to 7, in the record's column order.
            Dim objs(7) As Object

            objs(0) = dr("lgtype")
            objs(1) = lgkey
            objs(2) = lgvalue
            objs(3) = _pid
            objs(4) = _pgid
            objs(5) = _gid
            objs(6) = _fid
            objs(7) = tablename

            Dim drs As DataRow() = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + lgkey + "' and lgtype='" + dr("lgtype") + "'")
            If drs Is Nothing Or drs.Length = 0 Then
                iXmlProvider.AddRecord("aplanguageb", objs)
            Else
                iXmlProvider.UpdateRecord("aplanguageb", objs)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the pgid dropdown with the apmodel rows of the chosen process, ordered by porder, and
    ''' refreshes it through UpdatePanel3.
    ''' </summary>
    Private Sub Pid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pid1.SelectedIndexChanged

        Dim dv As DataView = iXmlProvider.GetDataView("apmodel", "pid='" + Replace(Pid1.iValue, "'", "''") + "'", "porder")
        pgid.DataBind(dv, False)
        pgid.iUpdatePanel = UpdatePanel3
        pgid.RegisterScript()

    End Sub


    ''' <summary>
    ''' Generates language keys for one selected program. Each key is stored back into its source
    ''' row's key column, and its text is sent to insertLanguage with the row's pid, pgid, gid and
    ''' fid.
    ''' </summary>
    Private Sub generateBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles generateBtn.Click

        If pgid.iValue <> "" Then
            Dim pgidrow As DataRow = iXmlProvider.SelectSingleRecord("apmodel", pgid.iValue)
            If Not (pgidrow Is Nothing) Then

                ' For example, pid "P1" and pgid "G01" give the title key "PG_P1_G01", and the
                ' help key below becomes "PG_HELP_G01". Both keys use the program name as their
                ' text.
                pgidrow("titlekey") = "PG_" + pgidrow("pid") + "_" + pgidrow("pgid")

                insertLanguage(pgidrow("titlekey"), pgidrow("name"), pgidrow("pid"), "apmodel", pgidrow("pgid"))

                pgidrow("abortname") = "PG_HELP_" + pgidrow("pgid")

                insertLanguage(pgidrow("abortname"), pgidrow("name"), pgidrow("pid"), "apmodel", pgidrow("pgid"))

                For Each modelg As DataRow In iXmlProvider.SelectRecords("apmodelg", "pgid='" + pgidrow("pgid") + "'") '遍歷獲取table

                    ' The program's codept decides which model-group columns become texts. Codes
                    ' "03" and "19" use document. Codes "15" and "08" use four report captions.
                    ' Code "st" uses dbname. Any other code generates no group keys.
                    Select Case pgidrow("codept").ToString
                        Case "03", "19"
                            modelg("mstring1") = "PGM_" + modelg("gid") + "_1"
                            If Not IsDBNull(modelg("document")) Then
                                insertLanguage(modelg("mstring1"), modelg("document"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                        Case "15", "08"
                            modelg("mstring1") = "PGM_1_" + modelg("gid") + "_1"
                            If Not IsDBNull(modelg("maintitle")) Then
                                insertLanguage(modelg("mstring1"), modelg("maintitle"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                            modelg("mstring2") = "PGM_" + modelg("gid") + "_2"
                            If Not IsDBNull(modelg("groupfooter")) Then
                                insertLanguage(modelg("mstring2"), modelg("groupfooter"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                            modelg("mstring3") = "PGM_" + modelg("gid") + "_3"
                            If Not IsDBNull(modelg("totaltitle")) Then
                                insertLanguage(modelg("mstring3"), modelg("totaltitle"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                            modelg("mstring4") = "PGM_" + modelg("gid") + "_4"
                            If Not IsDBNull(modelg("reportfooter")) Then
                                insertLanguage(modelg("mstring4"), modelg("reportfooter"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                        Case "st"
                            ' For "st", maintitle itself is overwritten with the key, and the text
                            ' comes from dbname.
                            modelg("maintitle") = "ST_" + modelg("gid") + "_maintitle"
                            If Not IsDBNull(modelg("dbname")) Then
                                insertLanguage(modelg("maintitle"), modelg("dbname"), modelg("pid"), "apmodelg", modelg("pgid"))
                            End If
                    End Select
                Next

                For Each field As DataRow In iXmlProvider.SelectRecords("apfield", "pgid='" + pgidrow("pgid") + "'")

                    ' FD1 keys are made for every codept except "05". FD2 keys are made only for
                    ' "19" or "05". So "19" gets both keys and "05" gets only FD2.
                    If Not Trim(CStr(field("fname"))) = "" And pgidrow("codept") <> "05" Then
                        field("titlekey1") = "FD1_" + field("gid") + "_" + field("fid")
                        insertLanguage(field("titlekey1"), field("fname"), field("pid"), "apfield", field("pgid"), field("gid"), field("fid"))
                    End If

                    If Not Trim(CStr(field("fnameg"))) = "" And (pgidrow("codept") = "19" Or pgidrow("codept") = "05") Then
                        field("titlekey2") = "FD2_" + field("gid") + "_" + field("fid")
                        insertLanguage(field("titlekey2"), field("fnameg"), field("pid"), "apfield", field("pgid"), field("gid"), field("fid"))
                    End If

                    If Not Trim(CStr(field("fieldtip"))) = "" Then
                        field("titlekey3") = "FDT_" + field("gid") + "_" + field("fid")
                        insertLanguage(field("titlekey3"), field("fieldtip"), field("pid"), "apfield", field("pgid"), field("gid"), field("fid"))
                    End If
                Next

                For Each fieldq As DataRow In iXmlProvider.SelectRecords("apfieldquery", "pgid='" + pgidrow("pgid") + "'")
                    If Not Trim(CStr(fieldq("fname"))) = "" Then
                        fieldq("titlekey1") = "FQ_" + fieldq("gid") + "_" + fieldq("fid")
                        insertLanguage(fieldq("titlekey1"), fieldq("fname"), fieldq("pid"), "apfieldquery", fieldq("pgid"), fieldq("gid"), fieldq("fid"))
                    End If

                    If Not Trim(CStr(fieldq("fieldtip"))) = "" Then
                        fieldq("titlekey3") = "FQT_" + fieldq("gid") + "_" + fieldq("fid")
                        insertLanguage(fieldq("titlekey3"), fieldq("fieldtip"), fieldq("pid"), "apfieldquery", fieldq("pgid"), fieldq("gid"), fieldq("fid"))
                    End If
                Next

                ' Only help rows of codetype "03" that belong to this program are used. The key is
                ' stored in imagepath, and gid and fid are passed as empty strings.
                For Each help As DataRow In iXmlProvider.SelectRecords("aphelp", "pgid2='" + pgidrow("pgid") + "' and codetype='03'")
                    If Not Trim(CStr(help("memo"))) = "" Then
                        help("imagepath") = "APHELP_" + help("pgid2") + "_" + help("pgidbefore")
                        insertLanguage(help("imagepath"), help("memo"), pgidrow("pid"), "aphelp", help("pgid2"), "", "")
                    End If
                Next


            End If
        End If

        ' This message is shown even when no program is selected or the selected one is not found.
        btn.MsgBox("Generate Finished!")
    End Sub

    ''' <summary>
    ''' Shows the raw, unpivoted aplanguageb rows whose key matches LikeKey in IGridView1. The
    ''' result is not limited by pid or language.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim filter As String = "lgkey like '%" & Replace(LikeKey.iValue, "'", "''") & "%' "
        Dim dt As DataTable = iXmlProvider.GetDataTable("aplanguageb")
        Dim dv As DataView = dt.DefaultView
        dv.RowFilter = filter
        IGridView1.DataSource = dv
        IGridView1.DataBind()
    End Sub
End Class
