' Lets the user pick fields of a table for one gid. The left list offers the table's fields that
' are not yet stored for that gid, or all of them when the gid lookup returns nothing. The right
' list shows the fields already stored for the gid, except those with code type 06. Page_Load
' reads gid once from the query string and derives pgid, pid and the table name from it; later
' postbacks reuse those values from the controls. Saving deletes and adds records from the
' comma-separated ids the client puts in DeletedID and selectedValue, then rebinds both lists.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.BusinessEntities


Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls

Partial Class SpecSelectFields
  Inherits System.Web.UI.Page

  Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    If Not IsPostBack Then
      ' Each lookup feeds the next: pgid comes from gid and pid from pgid, so this order must
      ' hold.
      gid.iValue = Request.QueryString("gid")
      pgid.iValue = ModularService.GetPgid(gid.iValue)
      pid.iValue = ModularService.GetPid(pgid.iValue)
      tbname.iValue = ModularService.GetTableName(gid.iValue)

      BindDropDownField()
    End If
  End Sub

  Private Sub BindDropDownField()
    fid.Items.Clear()
    fid2.Items.Clear()
    Dim db As BaseDataProvider
    db = DbSelector.GetDbClass
    Dim dr As DataRow
    Dim dt As DataTable
    Dim dv, dv2 As DataView
    Try
      ' If the table's field list cannot be read, both lists stay empty because they were cleared
      ' above.
      dv = iXmlProvider.GetDataView("aptablefields", "tbid='" & Replace(tbname.iValue, "'", "''") & "'")
    Catch ex As Exception
      Exit Sub
    End Try
    dt = New DataTable
    dt.Columns.Add(New DataColumn("fid", GetType(String)))
    dt.Columns.Add(New DataColumn("fname", GetType(String)))


    dv2 = iXmlProvider.GetDataView("apfield", "gid='" & Replace(gid.iValue, "'", "''") & "' and codeft<>'06'", "porder asc")
    If (Not dv2 Is Nothing) Then
        Dim keys(1) As Object
    For Each drv As DataRowView In dv
      keys(0) = drv("fid")
      keys(1) = gid.iValue

        ' A field already stored under the key fid plus gid is left out, so it cannot be picked
        ' twice.
        If (iXmlProvider.SelectSingleRecord("apfield", keys) Is Nothing) Then

            dr = dt.NewRow
            dr(0) = drv("fid")
            dr(1) = drv("fname")
            dt.Rows.Add(dr)
        End If
    Next
    Else
    For Each drv As DataRowView In dv
            dr = dt.NewRow
            dr(0) = drv("fid")
            dr(1) = drv("fname")
            dt.Rows.Add(dr)
    Next

    End If

    Me.fid.DataSource = New DataView(dt)
    Me.fid.DataBind()
    Me.fid.SelectedIndex = -1
    If dv2 Is Nothing Then
      Me.fid2.Items.Clear()
    Else
      fid2.DataSource = dv2
      fid2.DataBind()
      fid2.SelectedIndex = -1
      Dim listItem As System.Web.UI.WebControls.ListItem
      For Each listItem In fid2.Items
        ' Shows the value beside the text, e.g. text Name with value F1 becomes Name(F1).
        listItem.Text = listItem.Text & "(" & listItem.Value & ")"
      Next
    End If
  End Sub

  Private Sub SaveBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
    apfieldSave()
  End Sub

  Private Sub apfieldSave()
    Dim ErrMessage As String
    Dim deletedIDArr() As String
    Dim keys() As Object
    Dim item, script As String
    If DeletedID.Value.Trim <> "" Then
      deletedIDArr = Split(DeletedID.Value, ",")
      ReDim keys(1)
      ' Each id is deleted under the key (id, gid), matching the key used when building the left
      ' list.
      For Each item In deletedIDArr
        keys(0) = item
        keys(1) = gid.iValue
        iXmlProvider.DeleteRecord("apfield", keys)
      Next
    End If
    If selectedValue.Value.Trim <> "" Then
      ErrMessage = Business.AddApmodeg.apfieldSaveSelSpec(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue.Value.Split(","), "0")
      script = ""
      If ErrMessage <> "" Then
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled, letting the message sit inside a single-quoted alert string.
        script = script & "<script language=javascript>alert('" & Replace(Replace(Replace(Replace(ErrMessage, "\", "\\"), "'", "\'"), vbCr, "\r"), vbLf, "\n") & "')</script>"
      Else
        script = script & "<script language=javascript>" & vbCrLf
        ' On success the dialog hands back an empty return value and closes itself.
        script = script & "  window.returnValue='';" & vbCrLf
        script = script & "  window.close();" & vbCrLf
        script = script & "</script>" & vbCrLf
      End If
      Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "errscript", script)
    End If
    ' Rebinding after every save moves newly stored fields out of the left list and into the right
    ' one.
    BindDropDownField()
  End Sub
End Class
