Imports Belneren.Web
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls.iHtmlEditor
Imports System.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports System.Xml.Linq
Partial Public Class gen01Form
    Inherits System.Web.UI.Page 

    ''' <summary>
    ''' LoadData fills six groups of controls from "apmodelg" records. For each group it selects the
    ''' rows whose gid equals that group's own gid control, then copies each non-null column into
    ''' the matching control. A DBNull column leaves the control's current value untouched. If
    ''' several rows share a gid, they are applied in gid order, so the last row's non-null values
    ''' win. If no row matches, the group is left as it was.
    ''' </summary>
    Private Sub LoadData()
        Dim dr2 As DataRow()
        ' The gid text is placed inside single quotes in the filter, so each group's gid control
        ' must already hold its value before LoadData runs.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & g_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("formtype")) Then g_formtype.iValue = dr.Item("formtype")
            If Not IsDBNull(dr.Item("formpage")) Then g_formpage.iValue = dr.Item("formpage")
            If Not IsDBNull(dr.Item("isfax")) Then g_isfax.iValue = dr.Item("isfax")
            If Not IsDBNull(dr.Item("numonpage")) Then g_numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("parentpage")) Then g_parentpage.iValue = dr.Item("parentpage")
            If Not IsDBNull(dr.Item("qryfilter")) Then g_qryfilter.iValue = dr.Item("qryfilter")
            If Not IsDBNull(dr.Item("addcondition")) Then g_addcondition.iValue = dr.Item("addcondition")
            If Not IsDBNull(dr.Item("delcondition")) Then g_delcondition.iValue = dr.Item("delcondition")
            If Not IsDBNull(dr.Item("editcondition")) Then g_editcondition.iValue = dr.Item("editcondition")
            If Not IsDBNull(dr.Item("document")) Then g_document.iValue = dr.Item("document")
            ' mtalign is shown as a checkbox for this group. A stored "2" checks it, any other
            ' non-null value unchecks it, and DBNull leaves it as it was. Example: a stored 2
            ' gives CStr "2" and Checked = True, while "1" gives False.
            If Not IsDBNull(dr.Item("mtalign")) Then
                If CStr(dr.Item("mtalign")) = "2" Then
                    g_mtalign.Checked = True
                Else
                    g_mtalign.Checked = False
                End If
            End If
        Next
        ' dr2 is reused for every group; clearing it here only drops the previous result before
        ' the next query replaces it.
        dr2 = Nothing

        ' This group reads fewer columns than the one above: formpage, isfax, qryfilter, document
        ' and mtalign are not copied.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & f_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("formtype")) Then f_formtype.iValue = dr.Item("formtype")
            If Not IsDBNull(dr.Item("numonpage")) Then f_numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("parentpage")) Then f_parentpage.iValue = dr.Item("parentpage")
            If Not IsDBNull(dr.Item("addcondition")) Then f_addcondition.iValue = dr.Item("addcondition")
            If Not IsDBNull(dr.Item("editcondition")) Then f_editcondition.iValue = dr.Item("editcondition")
            If Not IsDBNull(dr.Item("delcondition")) Then f_delcondition.iValue = dr.Item("delcondition")
        Next
        dr2 = Nothing

        ' Unlike the first and batch groups, this group passes mtalign to bg_mtalign through
        ' iValue as the raw stored value instead of turning it into a checked state. It also reads
        ' maintitle.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & bg_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("formpage")) Then bg_formpage.iValue = dr.Item("formpage")
            If Not IsDBNull(dr.Item("isfax")) Then bg_isfax.iValue = dr.Item("isfax")
            If Not IsDBNull(dr.Item("numonpage")) Then bg_numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("parentpage")) Then bg_parentpage.iValue = dr.Item("parentpage")
            If Not IsDBNull(dr.Item("qryfilter")) Then bg_qryfilter.iValue = dr.Item("qryfilter")
            If Not IsDBNull(dr.Item("addcondition")) Then bg_addcondition.iValue = dr.Item("addcondition")
            If Not IsDBNull(dr.Item("delcondition")) Then bg_delcondition.iValue = dr.Item("delcondition")
            If Not IsDBNull(dr.Item("editcondition")) Then bg_editcondition.iValue = dr.Item("editcondition")
            If Not IsDBNull(dr.Item("maintitle")) Then bg_maintitle.iValue = dr.Item("maintitle")
            If Not IsDBNull(dr.Item("mtalign")) Then bg_mtalign.iValue = dr.Item("mtalign")
        Next
        dr2 = Nothing

        ' Only formtype, numonpage, parentpage and the add and edit conditions are copied for this
        ' group; delcondition is not read.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & bf_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("formtype")) Then bf_formtype.iValue = dr.Item("formtype")
            If Not IsDBNull(dr.Item("numonpage")) Then bf_numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("parentpage")) Then bf_parentpage.iValue = dr.Item("parentpage")
            If Not IsDBNull(dr.Item("addcondition")) Then bf_addcondition.iValue = dr.Item("addcondition")
            If Not IsDBNull(dr.Item("editcondition")) Then bf_editcondition.iValue = dr.Item("editcondition")
        Next
        dr2 = Nothing

        ' This group handles mtalign the same way as the first group ("2" means checked). It is
        ' also the only group besides the report group that loads timeout, ReportStyle, insertsql
        ' and deletesql.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & batch_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("document")) Then batch_document.iValue = dr.Item("document")
            If Not IsDBNull(dr.Item("isfax")) Then batch_isfax.iValue = dr.Item("isfax")
            If Not IsDBNull(dr.Item("timeout")) Then batch_timeout.iValue = dr.Item("timeout")
            If Not IsDBNull(dr.Item("numonpage")) Then batch_numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("parentpage")) Then batch_parentpage.iValue = dr.Item("parentpage")
            If Not IsDBNull(dr.Item("ReportStyle")) Then batch_ReportStyle.iValue = dr.Item("ReportStyle")
            If Not IsDBNull(dr.Item("mtalign")) Then
                If CStr(dr.Item("mtalign")) = "2" Then
                    batch_mtalign.Checked = True
                Else
                    batch_mtalign.Checked = False
                End If
            End If
            If Not IsDBNull(dr.Item("insertsql")) Then batch_insertsql.iValue = dr.Item("insertsql")
            If Not IsDBNull(dr.Item("deletesql")) Then batch_deletesql.iValue = dr.Item("deletesql")
        Next
        dr2 = Nothing

        ' The report group fills the most controls. Some columns feed two controls: maintitle goes
        ' to both maintitle and maintitle2, and qryfilter goes to both report_qryfilter and
        ' ReportQuery_qryfilter, so each pair starts out with identical text.
        dr2 = iXmlProvider.SelectRecords("apmodelg", "gid='" & report_gid.iValue & "'", "gid asc")
        For Each dr As DataRow In dr2
            If Not IsDBNull(dr.Item("qryfilter")) Then report_qryfilter.iValue = dr.Item("qryfilter")
            If Not IsDBNull(dr.Item("ReportType")) Then ReportType.iValue = dr.Item("ReportType")
            If Not IsDBNull(dr.Item("ReportStyle")) Then ReportStyle.iValue = dr.Item("ReportStyle")
            If Not IsDBNull(dr.Item("maintitletype")) Then maintitletype.iValue = dr.Item("maintitletype")
            If Not IsDBNull(dr.Item("maintitle")) Then maintitle.iValue = dr.Item("maintitle")
            If Not IsDBNull(dr.Item("maintitle")) Then maintitle2.iValue = dr.Item("maintitle")
            If Not IsDBNull(dr.Item("mtStyles")) Then mtStyles.iValue = dr.Item("mtStyles")
            If Not IsDBNull(dr.Item("pagetitle")) Then pagetitle.iValue = dr.Item("pagetitle")
            If Not IsDBNull(dr.Item("ptStyles")) Then ptStyles.iValue = dr.Item("ptStyles")
            If Not IsDBNull(dr.Item("pagenumberstyle")) Then pagenumberstyle.iValue = dr.Item("pagenumberstyle")
            If Not IsDBNull(dr.Item("pnStyles")) Then pnStyles.iValue = dr.Item("pnStyles")
            If Not IsDBNull(dr.Item("makedatestyle")) Then makedatestyle.iValue = dr.Item("makedatestyle")
            If Not IsDBNull(dr.Item("mdStyles")) Then mdStyles.iValue = dr.Item("mdStyles")
            If Not IsDBNull(dr.Item("gptitlestyle")) Then gptitlestyle.iValue = dr.Item("gptitlestyle")
            If Not IsDBNull(dr.Item("groupfooter")) Then groupfooter.iValue = dr.Item("groupfooter")
            If Not IsDBNull(dr.Item("gpdatastyle")) Then gpdatastyle.iValue = dr.Item("gpdatastyle")
            If Not IsDBNull(dr.Item("totaltitle")) Then totaltitle.iValue = dr.Item("totaltitle")
            If Not IsDBNull(dr.Item("totalstyle")) Then totalstyle.iValue = dr.Item("totalstyle")
            If Not IsDBNull(dr.Item("reportheader")) Then reportheader.iValue = dr.Item("reportheader")
            If Not IsDBNull(dr.Item("rphstyle")) Then rphstyle.iValue = dr.Item("rphstyle")
            If Not IsDBNull(dr.Item("reportfooter")) Then reportfooter.iValue = dr.Item("reportfooter")
            If Not IsDBNull(dr.Item("rpfstyle")) Then rpfstyle.iValue = dr.Item("rpfstyle")
            ' The stored paperwidth and paperheight are loaded as saved rather than derived from
            ' papersize. They can therefore differ from the pair that
            ' papersize_SelectedIndexChanged would compute.
            If Not IsDBNull(dr.Item("papersize")) Then papersize.iValue = dr.Item("papersize")
            If Not IsDBNull(dr.Item("paperhv")) Then paperhv.iValue = dr.Item("paperhv")
            If Not IsDBNull(dr.Item("paperwidth")) Then paperwidth.iValue = dr.Item("paperwidth")
            If Not IsDBNull(dr.Item("leftmargin")) Then leftmargin.iValue = dr.Item("leftmargin")
            If Not IsDBNull(dr.Item("rightmargin")) Then rightmargin.iValue = dr.Item("rightmargin")
            If Not IsDBNull(dr.Item("paperheight")) Then paperheight.iValue = dr.Item("paperheight")
            If Not IsDBNull(dr.Item("topmargin")) Then topmargin.iValue = dr.Item("topmargin")
            If Not IsDBNull(dr.Item("bottommargin")) Then bottommargin.iValue = dr.Item("bottommargin")
            If Not IsDBNull(dr.Item("numonpage")) Then numonpage.iValue = dr.Item("numonpage")
            If Not IsDBNull(dr.Item("rowheight")) Then rowheight.iValue = dr.Item("rowheight")
            If Not IsDBNull(dr.Item("pagebreakgroupafter")) Then pagebreakgroupafter.iValue = dr.Item("pagebreakgroupafter")
            If Not IsDBNull(dr.Item("timeout")) Then timeout.iValue = dr.Item("timeout")
            If Not IsDBNull(dr.Item("isfax")) Then report_isfax.iValue = dr.Item("isfax")
            If Not IsDBNull(dr.Item("qryfilter")) Then ReportQuery_qryfilter.iValue = dr.Item("qryfilter")
            If Not IsDBNull(dr.Item("addcondition")) Then r_addcondition.iValue = dr.Item("addcondition")
            If Not IsDBNull(dr.Item("editcondition")) Then r_editcondition.iValue = dr.Item("editcondition")
            If Not IsDBNull(dr.Item("delcondition")) Then r_delcondition.iValue = dr.Item("delcondition")
            If Not IsDBNull(dr.Item("insertsql")) Then r_insertsql.iValue = dr.Item("insertsql")
            If Not IsDBNull(dr.Item("deletesql")) Then r_deletesql.iValue = dr.Item("deletesql")
        Next
        dr2 = Nothing
    End Sub

    ''' <summary>
    ''' Picks a width and height pair for the chosen paper size and writes it to paperwidth and
    ''' paperheight, swapping the two according to paperhv. This handler is wired only to papersize,
    ''' so changing paperhv alone does not rerun it.
    ''' </summary>
    Private Sub papersize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles papersize.SelectedIndexChanged
        Dim pw As String, ph As String
        Select Case papersize.iValue
            Case "A3"
                pw = "29.7"
                ph = "42"
            Case "A4"
                pw = "21"
                ph = "29.7"
            ' Any size other than A3 or A4, including empty, falls back to the A4 pair, so pw and
            ' ph are always assigned before they are used below.
            Case Else
                pw = "21"
                ph = "29.7"
        End Select

        ' When paperhv is "h", the values go in unswapped: A4 gives width 21 and height 29.7. Any
        ' other paperhv value swaps them, so A4 gives width 29.7 and height 21, and A3 gives width
        ' 42 and height 29.7.
        If paperhv.iValue = "h" Then
            paperheight.iValue = ph
            paperwidth.iValue = pw
        Else
            paperheight.iValue = pw
            paperwidth.iValue = ph
        End If

    End Sub


    ''' <summary>
    ''' Rebinds the parent-page and form-page lists of the g, f, bg and bf groups to the "apmodelg"
    ''' records under the new pgid, sorted by gid. Parent lists receive records of formtype g or bg,
    ''' and form-page lists receive records of formtype f or bf.
    ''' </summary>
    Private Sub pgid_TextChanged(sender As Object, e As EventArgs) Handles pgid.TextChanged
        ' The brackets let the VB conversion keyword CStr serve as a local variable name.
        Dim [cstr] As String
        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        g_parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)
        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
        g_formpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)

        ' This is the same parent filter used for g_parentpage, so the f, bg and bf parent lists
        ' all show the same set of records.
        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        f_parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)

        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        bg_parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)
        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
        bg_formpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)

        [cstr] = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        bf_parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", [cstr], "gid asc"), True)
    End Sub

    ''' <summary>
    ''' For each data row whose second cell has text, replaces the contents of the last cell with a
    ''' "..." link. The link's onclick opens the MasterGridQuery window with a query string built
    ''' from the page's pgid, pid and g_gid values plus that cell's text.
    ''' </summary>
    Private Sub MasterGridView_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles MasterGridView.RowDataBound
        Dim gridrow As GridViewRow
        Dim btnTarget As String = ""
        Dim hydetail As System.Web.UI.WebControls.HyperLink
        Dim tc As System.Web.UI.WebControls.TableCell
        ' A codept of "19" selects pagetype=gm; any other value selects pagetype=g, and the rest
        ' of the string is the same. btnTarget is rebuilt on every row event, so the text appended
        ' per row never accumulates.
        If codept.iValue = "19" Then
            btnTarget = "pagetype=gm&pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & g_gid.iValue & "&fid="
        Else
            btnTarget = "pagetype=g&pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & g_gid.iValue & "&fid="
        End If


        gridrow = e.Row
        ' Header, footer, pager and other non-data rows match no case and are left unchanged.
        Select Case gridrow.RowType
            Case DataControlRowType.DataRow


                ' The target ends with "&fid=", so the second cell's text becomes the fid value.
                ' Example: pgid 5, pid 2, gid 7 and a cell reading "12" give
                ' "pagetype=g&pgid=5&pid=2&gid=7&fid=12". When the cell text is empty, the row
                ' keeps its bound last cell.
                If gridrow.Cells(1).Text <> "" Then
                    btnTarget = btnTarget + gridrow.Cells(1).Text
                    ' The last cell's existing controls are cleared so the link replaces whatever
                    ' that column rendered instead of being added beside it.
                    tc = gridrow.Cells(gridrow.Cells.Count - 1)
                    tc.Controls.Clear()
                    hydetail = New System.Web.UI.WebControls.HyperLink()
                    hydetail.Text = "..."
                    ' JavaScriptStringEncode escapes quotes and backslashes in the target, so the
                    ' target can sit inside the single-quoted JavaScript string passed to
                    ' OpenWindow.
                    hydetail.Attributes.Add("onclick", ("javascript:OpenWindow('MasterGridQuery','" + (System.Web.HttpUtility.JavaScriptStringEncode(btnTarget) + "');")))
                    hydetail.CssClass = "linkbutton"
                    tc.Controls.Add(hydetail)
                    ' This sets a custom HTML attribute named RowState to the literal text
                    ' "RowState.Edit". It does not change the GridView row's RowState property.
                    gridrow.Attributes(("RowState")) = "RowState.Edit"
                End If

        End Select


    End Sub
End Class
