' Edits one table definition and its field rows, both keyed by tbid: Panel1 holds the table's
' record under the SpecTablef schema, and GridView1 holds its rows from aptablefields. On the
' first load, the page fills the type and pid lists. It then loads the record named in the query
' string, or falls back to Add mode, and BindGrid shows that tbid's fields. The toolbar either
' saves the record and rewrites the grid's rows, or deletes both and restarts on an empty page.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.BusinessEntities

Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls

Partial Class SpecTablef
  Inherits System.Web.UI.Page

  Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    ' The toolbar is tied to Panel1 on every request, postbacks included, so its click handler can
    ' read and write the form.
    btn.DataContainer = Panel1
    btn.IsDisplay = False
    If Not Page.IsPostBack Then
      btn.DataSchema = "SpecTablef"
      AccessRight.SetUserRight(btn)

      GridView1.Attributes("bordercolor") = "#666666"
      GridView1.ButtonItemLayOut.AllowAddNew = False
      GridView1.ButtonItemLayOut.AllowDelete = False
      ReturnFtype()
      pid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True, iItemType.ItemIsString)

      ' npg=newload, used after a delete, skips the lookup and leaves the form empty.
      If Not Request.QueryString("npg") = "newload" Then
        Try
          Dim dr As DataRow = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
          btn.PgMode = PageMode.Edit
        Catch ex As Exception
          tbid.iValue = Request.QueryString("tbid")
          tbid.ReadOnly = False
          btn.PgMode = PageMode.Add
        End Try
      End If
      BindGrid()
    End If
  End Sub

  '给GridView赋值
  Private Sub BindGrid()
    Dim TableData As DataView

    TableData = iXmlProvider.GetDataView("aptablefields", "tbid='" & Replace(tbid.iValue, "'", "''") & "'")
    ' With no fields yet, one blank row built on a structure-only copy of aptablefields is bound
    ' and marked as added, so the grid opens on an editable new line.
    If TableData.Count = 0 Then
      Dim tableData2 As New DataTable("bb")
      Dim newRow As DataRow
      tableData2 = iXmlProvider.GetDataTable("aptablefields").Clone
      newRow = tableData2.NewRow
      newRow("tbid") = ""
      newRow("fid") = ""
      tableData2.Rows.Add(newRow)
      GridView1.DataSource = tableData2
      GridView1.DataBind()
      GridView1.Rows.Item(0).Attributes("RowState") = "RowState.Add"
      GridView1.iUpdatePanel = UpdatePanel1
      GridView1.RegisterScript()
      tableData2.Dispose()
    Else
      GridView1.DataSource = TableData
      GridView1.DataBind()
      GridView1.iUpdatePanel = UpdatePanel1
      GridView1.RegisterScript()
    End If
    TableData.Dispose()
  End Sub

  Private Sub ReturnFtype()
    Dim tmpstr As String
    Dim TmpFtype As String
    TmpFtype = ""
    ' The type choices depend on the database: MySql and Oracle get the same list, and the
    ' trailing comma in the SQL Server list yields an empty last item; this runs only on the first
    ' load, so items never repeat.
    Select Case DbSelector.DataBaseType
      Case DbSelector.DBType.MySql
        TmpFtype = "CHAR,VARCHAR,NCHAR,NVARCHAR2,NUMBER,DATE,LONG,RAW,FLOAT"
      Case DbSelector.DBType.Oracle
        TmpFtype = "CHAR,VARCHAR,NCHAR,NVARCHAR2,NUMBER,DATE,LONG,RAW,FLOAT"
      Case DbSelector.DBType.SQLServer
      TmpFtype = "nvarchar,char,nchar,varchar,int,decimal,ntext,float,datetime,image,money,numeric,real,smalldatetime,smallint,smallmoney,text,tinyint,bigint,binary,bit,"
    End Select
    Dim objItem As System.Web.UI.WebControls.ListItem
    objItem = Nothing
    For Each tmpstr In Split(TmpFtype, ",")
      objItem = New System.Web.UI.WebControls.ListItem
      objItem.Text = tmpstr
      objItem.Value = tmpstr
      ftype.Items.Add(objItem)
    Next tmpstr
  End Sub

  ''' <summary>
  ''' Saves the virtual table into aptable (Panel1, by the SpecTablef schema) and the grid's
  ''' changed lines into aptablefields under its tbid: deleted lines by their key, added and edited
  ''' lines replaced whole. Delete removes the table with its fields.
  ''' </summary>
  Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
    Select Case btn.ButtonID
      Case iButtonID.Save
        Try
          If btn.PgMode = PageMode.Add Then
            iXmlProcess.db_Insert(Panel1, btn.DataSchema)
          Else
            iXmlProcess.db_Update(Panel1, btn.DataSchema)
          End If
          Dim fields As DataTable = iXmlProvider.GetDataTable("aptablefields")
          For Each line As DataRow In GridView1.GetDataTable().Rows
            ' A deleted row only has its Original values readable, so its fid is read from that
            ' version.
            Dim version As DataRowVersion = IIf(line.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
            ' Each row's stored record is removed first, and rows still present are then re-added
            ' whole, so an edit acts as a replace.
            iXmlProvider.DeleteRecord("aptablefields", New Object() {tbid.iValue, line("fid", version)})
            If line.RowState <> DataRowState.Deleted Then
              Dim values(fields.Columns.Count - 1) As Object
              For i As Integer = 0 To fields.Columns.Count - 1
                ' Columns the grid lacks stay Nothing, and tbid is then forced to the form's value
                ' so every row belongs to the table being saved.
                If line.Table.Columns.Contains(fields.Columns(i).ColumnName) Then values(i) = line(fields.Columns(i).ColumnName)
              Next
              values(fields.Columns("tbid").Ordinal) = tbid.iValue
              iXmlProvider.AddRecord("aptablefields", values)
            End If
          Next
          btn.MsgBox(Utility.iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
          btn.MsgBox(ex.Message)
        End Try
        ' The grid is rebound even after an error, so it shows what is actually stored.
        BindGrid()
      Case iButtonID.ConfirmDel
        iXmlProcess.db_Delete(Panel1, btn.DataSchema)
        ' All fields with this tbid go along with the table, then the page reloads in newload mode
        ' for a fresh entry.
        iXmlProvider.DeleteRecords("aptablefields", "tbid='" & Replace(tbid.iValue, "'", "''") & "'")
        Response.Redirect("SpecTablef.aspx?npg=newload")
      Case Else
        ' Other toolbar buttons fall through to the control's own handling.
        btn.BtnClick()
    End Select
  End Sub


  Protected Sub QueryBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QueryBtn.Click
    BindGrid()
  End Sub

End Class
