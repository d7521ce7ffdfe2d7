Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Xunit

Namespace Grid
    ''' <summary>
    ''' A head/detail page as the f pages with an edit grid are made (ACT010106f): the head (a user)
    ''' in Panel1 saved by the form toolbar, its lines (apuserright) in Grid1 with the head key in
    ''' iEditGridView_ParentRequest, an empty grid bound with one hidden "RowState.Add" row.
    ''' </summary>
    Public Class UserRightEditPage
        Inherits Page
        ''' <summary>
        ''' The controls are created with the page instance, so they exist before OnInit assigns
        ''' their IDs.
        ''' </summary>
        Protected form1 As New HtmlForm
        Protected btn As New iMasterFormToolBar
        Protected Panel1 As New iPanel
        Protected userid As New iTextBox
        Protected uname As New iTextBox
        Protected compid As New iTextBox
        Protected iEditGridView_ParentRequest As New iPanel
        Protected userid_ParentKey As New iTextBox
        Protected Grid1 As New iEditGridView

        ''' <summary>
        ''' The IDs must match the names that the test posts: userid, uname, compid,
        ''' userid_ParentKey, and Grid1 for Grid1_Data.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            btn.ID = "btn"
            Panel1.ID = "Panel1"
            userid.ID = "userid"
            uname.ID = "uname"
            compid.ID = "compid"
            iEditGridView_ParentRequest.ID = "iEditGridView_ParentRequest"
            userid_ParentKey.ID = "userid_ParentKey"
            Grid1.ID = "Grid1"
            ' The grid's columns are the two apuserright fields that the posted Grid1_Data rows
            ' give values for.
            For Each col As String In New String() {"pgid", "qrycheck"}
                Dim f As New iBoundField
                f.DataValueField = col
                f.HeaderText = col
                Grid1.Columns.Add(f)
            Next
            ' The whole tree is built before MyBase.OnInit, so posted values can be loaded into
            ' these controls.
            Controls.Add(form1)
            form1.Controls.Add(btn)
            form1.Controls.Add(Panel1)
            Panel1.Controls.Add(userid)
            Panel1.Controls.Add(uname)
            Panel1.Controls.Add(compid)
            form1.Controls.Add(iEditGridView_ParentRequest)
            iEditGridView_ParentRequest.Controls.Add(userid_ParentKey)
            form1.Controls.Add(Grid1)
            MyBase.OnInit(e)
        End Sub

        ''' <summary>
        ''' These settings are applied on every request, postbacks included, after base OnLoad. The
        ''' grid and toolbar are therefore set up before ASP.NET raises the Save postback event,
        ''' which comes after Load.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' The first column's header is overwritten with "Del".
            Grid1.Columns(0).HeaderText = "Del"
            Grid1.ButtonItemLayOut.AllowAddNew = True
            Grid1.ButtonItemLayOut.AllowDelete = True
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()"
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()"
            ' The toolbar saves and loads the head fields inside Panel1.
            btn.DataContainer = Panel1
            If Not IsPostBack Then
                ' GRIDT02f is the apuser form group that the test registers before it requests the
                ' page.
                btn.DataSchema = "GRIDT02f"
                btn.QueryAction()
                Grid1.TableName = "apuserright"
                Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
                ' The query returns no rows but carries the apuserright columns. One blank row is
                ' then added so the grid renders a row for the client script to copy.
                Dim dt As DataTable = db.GetDataTable("select * from apuserright where userid=''")
                ' The connection is released before binding, because the DataTable already holds
                ' what is bound.
                db.Disconnect()
                dt.Rows.Add(dt.NewRow())
                Grid1.DataSource = dt
                Grid1.DataBind()
                ' The blank row is marked as an added row and hidden. The first response is
                ' checked for this RowState attribute.
                Grid1.Rows(0).Attributes("RowState") = "RowState.Add"
                Grid1.Rows(0).Attributes("style") = "display:none"
                ' The script is registered after the rows are bound.
                Grid1.RegisterScript()
            End If
        End Sub
    End Class

    <Collection("GridSite")>
    Public Class EditGridTests
        <Fact>
        Public Sub LinesAddedAndDeletedOnTheClientAreSavedWithTheHeadRecord()
            Dim host As GridHost = GridSite.Host
            ' Program GRIDT02 gets every right flag set to 1. Its group GRIDT02f is the apuser
            ' form group named by the page's DataSchema.
            host.AddMetadata("apmodel", New String(,) {{"pgid", "GRIDT02"}, {"pid", "ACT"}, {"name", "User form"}, {"qrycheck", "1"}, {"inscheck", "1"}, {"updcheck", "1"}, {"delcheck", "1"}})
            host.AddMetadata("apmodelg", New String(,) {{"gid", "GRIDT02f"}, {"pgid", "GRIDT02"}, {"tbname", "apuser"}, {"formtype", "f"}})
            ' The user id is "e" plus eight hex digits, so each run works with its own apuser and
            ' apuserright rows.
            Dim user As String = "e" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim page As String = GetType(UserRightEditPage).AssemblyQualifiedName
            Dim url As String = "ACT/userright.aspx?npg=newload"
            Try
                ' The first request is a GET with no posted data.
                Dim html As String = host.Request(page, url, Nothing)
                Assert.Contains("iEditGridView_AddNewRow()", html)
                Assert.Contains("RowState=""RowState.Add""", html)

                ' What iEditGridView_AddNewRow / iEditGridView_Keep leave in Grid1_Data after two new lines.
                Dim data As String = "[{""RowState"":""RowState.Add"",""Values"":{""pgid"":""ACT010101"",""qrycheck"":""1""}}," & _
                                     "{""RowState"":""RowState.Add"",""Values"":{""pgid"":""ACT010102"",""qrycheck"":""0""}}]"
                ' __EVENTTARGET=btn with argument Save raises the toolbar's save. The lines come
                ' from the JSON in Grid1_Data. userid_ParentKey is posted empty, yet the checks
                ' below find the lines under the head's userid.
                html = host.Request(page, url, GridSite.PostBack(html, "userid=" & user & "&uname=U&compid=01&userid_ParentKey=&Grid1_Data=" & HttpUtility.UrlEncode(data) & "&__EVENTTARGET=btn&__EVENTARGUMENT=Save"))
                Assert.Equal("U", host.Scalar("select uname from apuser where userid='" & user & "'"))
                ' string_agg ordered by pgid gives "ACT010101:1,ACT010102:0" for the two lines
                ' posted.
                Assert.Equal("ACT010101:1,ACT010102:0", host.Scalar("select string_agg(pgid||':'||qrycheck, ',' order by pgid) from apuserright where userid='" & user & "'"))

                ' A saved line deleted on the client goes, by the head key too: another user's line stays.
                host.Execute("insert into apuserright (userid, pgid) values ('" & user & "z','ACT010101')")
                ' A single Delete row names ACT010101. It is posted back on the page the save
                ' returned.
                data = "[{""RowState"":""RowState.Delete"",""Values"":{""pgid"":""ACT010101"",""qrycheck"":""1""}}]"
                html = host.Request(page, url, GridSite.PostBack(html, "userid=" & user & "&uname=U2&compid=01&userid_ParentKey=&Grid1_Data=" & HttpUtility.UrlEncode(data) & "&__EVENTTARGET=btn&__EVENTARGUMENT=Save"))
                Assert.Equal("U2", host.Scalar("select uname from apuser where userid='" & user & "'"))
                Assert.Equal("ACT010102:0", host.Scalar("select string_agg(pgid||':'||qrycheck, ',' order by pgid) from apuserright where userid='" & user & "'"))
                ' The line of the user+"z" user with the same pgid is untouched, so the delete
                ' also matched on the head key.
                Assert.Equal("1", host.Scalar("select count(*) from apuserright where userid='" & user & "z'"))
            Finally
                ' The like pattern removes the lines of both the test user and the user+"z" user.
                host.Execute("delete from apuserright where userid like '" & user & "%'")
                host.Execute("delete from apuser where userid='" & user & "'")
            End Try
        End Sub

        <Fact>
        Public Sub AColumnTitleWithADoubleQuoteStaysOneStringInTheColumnScript()
            Dim f As New iBoundField
            ' The title holds a double quote and a backslash.
            f.HeaderText = "Size 5"" \ 6"
            ' Both characters are escaped in the column script, " as \" and \ as \\, so the title
            ' stays a single string literal.
            Assert.Contains("TitleName:""Size 5\"" \\ 6"",", f.ColumnJasonString)
        End Sub
    End Class
End Namespace
