' Shows the "apconnect" records from iXmlProvider in Grid1 and saves edits made to them. On first
' load, QueryAction binds a copy of the table with one extra blank row keyed "NEW". On SaveBtn
' click, each grid row is read back through its named controls. A NEW row becomes a fresh record
' through AddRecord, and any other row's record is fetched by cntid and has its fields
' overwritten.
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

Public Class setConnect
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding only on first load keeps the posted-back edits in Grid1, so SaveBtn_Click reads
        ' what the user typed.
        If Not IsPostBack Then
            QueryAction()
        End If
    End Sub
    Private Sub QueryAction()
        Dim oDt As DataTable
        ' Bind a copy, so the Dispose below never touches the provider's own table. Its cntid is text,
        ' so that the blank last row can be the "NEW" one.
        oDt = iXmlProvider.GetDataTable("apconnect").Clone
        ' Both changes come before ImportRow, since a column's type can't change once it holds
        ' data, and an auto-increment column must stay an integer type.
        oDt.Columns("cntid").AutoIncrement = False
        oDt.Columns("cntid").DataType = GetType(String)
        For Each r As DataRow In iXmlProvider.GetDataTable("apconnect").Rows
            oDt.ImportRow(r)
        Next
        Dim dr As DataRow = oDt.NewRow
        dr("cntid") = "NEW"
        oDt.Rows.Add(dr)

        Grid1.DataSource = oDt
        Grid1.DataBind()
        oDt.Dispose()
    End Sub
    Private Sub SaveBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        Dim dgItem As DataGridItem
        Dim oDataRow As DataRow
        Dim oValues() As Object
        Dim cID As Label
        Dim cName, conStr As TextBox
        Dim oDropList As iDropDownList
        Dim cntid As String
        For Each dgItem In Grid1.Items
            cID = DirectCast(dgItem.FindControl("cntid"), Label)
            cName = DirectCast(dgItem.FindControl("cntName"), TextBox)
            oDropList = DirectCast(dgItem.FindControl("databasetype"), iDropDownList)
            conStr = DirectCast(dgItem.FindControl("connectstring"), TextBox)

            ' Rows whose connection string is blank or only spaces are skipped, so an untouched
            ' NEW row adds nothing.
            If Not conStr.Text.Trim = "" Then
                cntid = cID.Text

                If cID.Text = "NEW" Then
                    ' cntid (auto-increment) and memo stay Nothing.
                    oValues = New Object() {Nothing, cName.Text, oDropList.iValue, conStr.Text, Nothing}
                    iXmlProvider.AddRecord("apconnect", oValues)
                Else
                    ' Any label other than "NEW" is taken as an existing key, and the new values
                    ' are written straight into the returned row.
                    oDataRow = iXmlProvider.SelectSingleRecord("apconnect", cntid)

                    oDataRow("cntname") = cName.Text
                    oDataRow("databasetype") = oDropList.iValue
                    oDataRow("connectstring") = conStr.Text
                End If
            End If
        Next
    End Sub

    Private Sub DelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelBtn.Click
        Dim dgItem As DataGridItem

        For Each dgItem In Grid1.Items
        Next
    End Sub
End Class
