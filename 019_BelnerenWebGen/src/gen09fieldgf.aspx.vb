' Edits one record of the "gen09fieldgf" schema, whose fields live in Panel1, together with three
' chained selectors (pid, then pgid, then gid) and a display-type list that follows the codeft
' selection. On a normal first load the record is queried from the query string, the chain is
' rebound from the loaded values, and the three choices are saved in session under the gen01_
' keys. After a delete the page is transferred back to itself with npg=newload, and the chain is
' rebuilt from those session keys instead of a query. Toolbar actions insert, update or delete
' through Panel1, and switch the page mode shown to the user.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Belneren.Web
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Business
Imports System.Data


Public Class gen09fieldgf
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, so the captions and the isprint state below are reapplied on
    ''' postbacks too; everything inside the IsPostBack test runs only once.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        databasetype.iValue = System.Configuration.ConfigurationManager.AppSettings("DatabaseType").ToLower
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        IsDisplay.Text = iMessage.GetString("gen01fieldg_isdisplaygrid")
        isprint.Text = iMessage.GetString("gen01fieldg_isexport")

        If Not IsPostBack Then
            btn.DataSchema = "gen09fieldgf"
            AccessRight.SetUserRight(btn)

            Dim dr As DataRow
            Dim sqlWhere As String = ""

            ' pid is filled with all approcess rows before the record query, so the query can
            ' select the stored value in a list that already has it.
            pid.DataBind(iXmlProvider.GetDataView("approcess", sqlWhere, "porder asc"), True)

            pagetype.iValue = Request("pagetype")

            If Request.QueryString("npg") <> "newload" Then
                excludetype.Items(0).Text = iMessage.GetString("excludetype_0")
                excludetype.Items(1).Text = iMessage.GetString("excludetype_1")
                excludetype.Items(2).Text = iMessage.GetString("excludetype_2")
                excludetype.Items(3).Text = iMessage.GetString("excludetype_3")
                excludetype.Items(4).Text = iMessage.GetString("excludetype_4")
                excludetype.Items(5).Text = iMessage.GetString("excludetype_5")

                Try
                    ' If the query throws, dr stays Nothing, and the display-type binding below
                    ' falls back to an empty selection.
                    dr = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                Catch ex As Exception
                    btn.MsgBox(ex.Message)
                End Try

                ' pgid's list is built from the value pid holds at this point, after the query;
                ' gid is then filtered by both pid and pgid.
                sqlWhere = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sqlWhere, "porder asc"), True)

                sqlWhere = "pid='" & pid.iValue & "' and pgid='" & pgid.iValue & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", sqlWhere, "gid desc"), True)

                Dim dtDisplay As DataTable = GetDisplayTypeData(codeft.iValue)
                displaytype.DataBind(dtDisplay.DefaultView, False, , If(dr Is Nothing, "", CStr(dr("displaytype"))))
                dtDisplay.Dispose()

                ' These session keys are what the newload branch reads back, so they must be
                ' written before any delete can transfer here.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue

                Dim drs() As DataRow
                Dim drg0101 As DataRow
                drs = iXmlProvider.SelectRecords("apmodel", "pgid='" & pgid.iValue & "'")

                ' Each apmodel row for the pgid applies its settings in turn, so with several rows
                ' the last one that has a codept decides the final state. Rows with a null codept
                ' are skipped and change nothing.
                For Each drg0101 In drs
                    If Not IsDBNull(drg0101("codept")) Then
                        ' Under "03", isorder is left as the markup set it, while the other two
                        ' cases make it read-only.
                        If drg0101("codept") = "03" Then
                            isSaveAdd.Enabled = False
                            isSaveEdit.Enabled = False

                            maxLengthTitle.Style.Add("display", "none")
                            maxLengthData.Style.Add("display", "none")

                            IsDisplay.ReadOnly = True
                            isdisable.ReadOnly = True

                        ElseIf drg0101("codept") = "12" Then
                            isSaveAdd.Visible = True
                            isSaveEdit.Visible = True

                            maxLengthTitle.Style.Add("display", "")
                            maxLengthData.Style.Add("display", "")

                            IsDisplay.ReadOnly = True
                            isdisable.ReadOnly = False
                            isorder.ReadOnly = True

                        Else
                            isSaveAdd.Visible = True
                            isSaveEdit.Visible = True

                            maxLengthTitle.Style.Add("display", "")
                            maxLengthData.Style.Add("display", "")

                            IsDisplay.ReadOnly = True
                            isdisable.ReadOnly = True
                            isorder.ReadOnly = True
                        End If
                    End If
                Next

                ' Only codeft "11" or "16" sets this script key; other values leave it as it was.
                If codeft.iValue = "11" Or codeft.iValue = "16" Then
                    setjavascript.Key = "gen01fieldf_detailset"
                End If

            Else
                ' Restores the chain saved before the delete. pgid and gid are each bound with
                ' their saved value as the selection, and gid here is filtered by pgid alone.
                pid.iValue = CStr(Session("gen01_pid"))

                sqlWhere = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sqlWhere, "porder asc"), True, , CStr(Session("gen01_pgid")))

                sqlWhere = "pgid='" & pgid.iValue & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", sqlWhere, "gid asc"), True, , CStr(Session("gen01_gid")))
            End If

        End If

        ' Runs outside the IsPostBack test so the isprint caption and visibility follow whichever
        ' pgid is current. Its page type "12" shows it with the tree-view caption; an empty pgid
        ' or any other type hides it.
        If pgid.iValue <> "" AndAlso ModularService.GetPageType(pgid.iValue) = "12" Then
            isprint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
            isprint.Visible = True
        Else
            isprint.Text = iMessage.GetString("gen01fieldg_isexport")
            isprint.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebinds both lower levels because a new pid makes the old pgid and gid invalid. The isprint
    ''' test is repeated here because this handler runs after Page_Load and can change pgid.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pid.SelectedIndexChanged
        Dim sqlWhere As String

        sqlWhere = "pid='" & pid.iValue & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", sqlWhere, "porder asc"), True)

        sqlWhere = "pgid='" & pgid.iValue & "'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", sqlWhere, "gid desc"), True)

        If pgid.iValue <> "" AndAlso ModularService.GetPageType(pgid.iValue) = "12" Then
            isprint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
            isprint.Visible = True
        Else
            isprint.Text = iMessage.GetString("gen01fieldg_isexport")
            isprint.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Only gid depends on pgid, so only gid is rebound here.
    ''' </summary>
    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pgid.SelectedIndexChanged
        Dim sqlWhere As String

        sqlWhere = "pgid='" & pgid.iValue & "'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", sqlWhere, "gid desc"), True)

    End Sub

    ''' <summary>
    ''' Rebinds from a fresh table each time. A codeft with no case in GetDisplayTypeData leaves the
    ''' list with no items.
    ''' </summary>
    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles codeft.SelectedIndexChanged
        Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dt
        displaytype.DataBind()
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Builds an in-memory Name/ID table and never touches the database. For example, "02" gives
    ''' six rows such as Name "Y/N" with ID "YN", "11" or "12" gives three, and any other code gives
    ''' zero rows. Callers dispose the table once it is bound.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ID", System.Type.GetType("System.String")))
        Dim dr As DataRow

        Select Case codeft
            Case "02"
                dr = dt.NewRow
                dr("Name") = "1/0"
                dr("ID") = "10"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "Y/N"
                dr("ID") = "YN"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "Yes/No"
                dr("ID") = "YesNo"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "On/Off"
                dr("ID") = "OnOff"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "True/False"
                dr("ID") = "TF"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "Open/Close"
                dr("ID") = "OpenClose"
                dt.Rows.Add(dr)
            Case "11", "12"
                dr = dt.NewRow
                dr("Name") = "OnlyText"
                dr("ID") = "onlytext"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "OnlyValue"
                dr("ID") = "onlyvalue"
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr("Name") = "TextAndValue"
                dr("ID") = "textandvalue"
                dt.Rows.Add(dr)
        End Select

        Return dt
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                ' A failed insert keeps the page in Add mode so the user can retry, while a
                ' successful one switches it to Edit.
                If btn.PgMode = PageMode.Add Then

                    Try
                        Belneren.Web.DataAccess.iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)

                        ' Saving the chain after a successful insert lets a later newload restore
                        ' these same selections.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue

                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try


                ElseIf btn.PgMode = PageMode.Edit Then

                    Try
                        Belneren.Web.DataAccess.iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try

                End If

            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' The schema name doubles as the page name, and npg=newload sends Page_Load
                    ' down the session-restore branch instead of querying the deleted record.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Always updates, whatever the toolbar's mode, and stays in Edit mode whether it succeeds or
    ''' fails.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            iXmlProcess.db_Update(Panel1, btn.DataSchema)
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try

    End Sub

End Class
