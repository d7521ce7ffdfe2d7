Option Explicit On

Imports System.ComponentModel
Imports System.Web.UI.WebControls

<LicenseProvider(GetType(BelnerenGenLicenseProvider))> _
Public Class gen010105
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled once per request in InitializeComponent; CopyBtn_Click reads it and refuses to copy a
    ''' model whose codeap is "02" while it is False.
    ''' </summary>
    Private _licensed As Boolean

#Region " Web 窗體設計工具產生的程式碼 "

    '  注意: 下列預留位置宣告為 Web 窗體設計工具所需的
    '  以下為 Web 窗體設計工具所需的預留位置宣告。
    '  請請勿刪除或移動它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        _licensed = LicenseManager.IsValid(GetType(gen010105))
    End Sub


    ''' <summary>
    ''' Init runs before Load and before postback event handlers, so _licensed is set before either
    ''' button handler can read it.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '  不要刪除或修改  InitializeComponent() 方法呼叫
        '  請勿使用 Web 窗體設計工具修改此方法的程式碼。
        '  請不要使用程式碼編輯器修改此方法的內容。

        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists are filled only on the first request, so a postback does not rebind them and
        ' does not reset the user's current choices.
        If Not IsPostBack Then
            btn.DataSchema = "gen010105"
            btn.UserID = Belneren.Web.Business.Business.Userid
            btn.IsDisplay = False
            btn.IsQuery = False
            btn.IsExecute = False


            ' The filter expression drops approcess rows whose pid is GEN; the remaining rows are
            ' ordered by porder.
            Dim columnValue As String = "pid<>'GEN'"

            pid.DataBind(Belneren.Web.DataAccess.iXmlProvider.GetDataView("approcess", columnValue, "porder asc"), True)
            Dim item As ListItem
            ' Code gets two fixed entries, "settings" (preselected) and "help". Their captions
            ' come from message resources under the gen010104 keys.
            item = New ListItem()
            item.Text = Belneren.Web.Utility.iMessage.GetString("gen010104_settings")
            item.Value = "settings"
            item.Selected = True
            Code.Items.Add(item)

            item = New ListItem()
            item.Text = Belneren.Web.Utility.iMessage.GetString("gen010104_help")
            item.Value = "help"
            Code.Items.Add(item)
        End If

    End Sub

    ''' <summary>
    ''' The uploaded XML is read together with its inline schema. It is then written back, schema
    ''' included, to a timestamped file under the base import path, or under a Storeid subfolder
    ''' when one is given. The outcome is reported in msg.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If Not (ImportFile.PostedFile Is Nothing) Then
            Try
                Dim xmlDataSet As DataSet = New DataSet()
                xmlDataSet.ReadXml(ImportFile.PostedFile.InputStream, XmlReadMode.ReadSchema)

                Dim iPath As String = DataAccess.iXmlProvider.BaseImportXmlPath
                ' A blank or whitespace-only Storeid puts the file directly in the base import
                ' folder.
                If Not String.IsNullOrEmpty(Storeid.Text.Trim()) Then
                    Dim basePath As String = iPath
                    iPath = System.IO.Path.Combine(iPath, Storeid.Text.Trim())
                    ' The combined path must resolve inside the base folder. For example, with
                    ' base C:\imp and Storeid "..\x", the path resolves to C:\x\, which does not
                    ' start with C:\imp\, so the ArgumentException is raised and then shown by the
                    ' Catch below as a failure.
                    If Not IsInsideFolder(basePath, iPath) Then
                        Throw New System.ArgumentException("Storeid")
                    End If
                End If
                ' A store's folder is created the first time that store imports a file.
                If Not (System.IO.Directory.Exists(iPath)) Then
                    System.IO.Directory.CreateDirectory(iPath)
                End If
                ' The name is fourteen digits of local time down to the second, so two imports
                ' into the same folder within the same second get the same file name.
                iPath = System.IO.Path.Combine(iPath, Now.ToString("yyyyMMddHHmmss") + ".xml")
                xmlDataSet.WriteXml(iPath, XmlWriteMode.WriteSchema)

                msg.Text = Belneren.Web.Utility.iMessage.GetString("GEN010105_SUCCESS")

            Catch ex As System.Exception
                ' Any error, including malformed XML and the Storeid rejection above, ends up
                ' here; its message is appended after a line break.
                msg.Text = Belneren.Web.Utility.iMessage.GetString("GEN010105_FAILURE") & "<br />" & ex.Message

            End Try

        Else
            ' PostedFile is Nothing when the request carried no file for the input.
            msg.Text = Belneren.Web.Utility.iMessage.GetString("GEN010105_SELECT")
        End If
    End Sub

    ''' <summary>
    ''' Both paths are resolved to full form, trailing separators are stripped, and exactly one
    ''' separator is appended before a case-insensitive prefix comparison. The appended separator
    ''' keeps C:\imp2\ from matching base C:\imp\. A path equal to the base counts as inside, and an
    ''' empty argument stands for the current directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal basePath As String, ByVal candidate As String) As Boolean
        Dim separators As Char() = New Char() {System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar}
        Dim baseFull As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(basePath), ".", basePath)).TrimEnd(separators) & System.IO.Path.DirectorySeparatorChar
        Dim candidateFull As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(candidate), ".", candidate)).TrimEnd(separators) & System.IO.Path.DirectorySeparatorChar
        Return candidateFull.StartsWith(baseFull, System.StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' The selected pid value is concatenated into a filter expression for apmodel; rows are
        ' sorted by pid and then porder.
        Dim columnValue As String = "pid='" & pid.iValue & "'"
        Dim dv As DataView = DataAccess.iXmlProvider.GetDataView("apmodel", columnValue, "pid,porder asc")

        OldProgId.DataBind(dv, False)

        ' Each caption gets its key in front, so value "A01" with text "Orders" becomes
        ' "A01--Orders".
        For Each item As ListItem In OldProgId.Items
            item.Text = item.Value & "--" & item.Text
        Next
    End Sub

    ''' <summary>
    ''' The copy runs in this order: validate the new id, apply the licence gate, and reject an id
    ''' that already exists. It then gathers the old program's rows into six empty clones of the
    ''' model tables, rewrites every pgid and gid to the new id, and merges the result into the
    ''' shared data set or a store's data set.
    ''' </summary>
    Private Sub CopyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyBtn.Click
        Me.msg.Text = ""
        If NewProgId.iValue = "" Then
            msg2.Text = "New FileName Can't Be Empty!"

            Exit Sub

        ElseIf Not _licensed AndAlso (DataAccess.ModularService.GetApModel(OldProgId.iValue)!codeap = "02") Then
            msg2.Text = "The programm can't be copied because the version of this tool ware too lower!"

            Exit Sub
        Else
            Dim iRow As DataRow
            iRow = Nothing
            ' A blank StoreidCopy targets the shared model data; otherwise the check goes against
            ' that store's records. The merge further down makes the same choice.
            If String.IsNullOrEmpty(StoreidCopy.Text.Trim()) Then
                iRow = DataAccess.iXmlProvider.SelectSingleRecord("apmodel", NewProgId.iValue)
            Else
                iRow = DataAccess.iXmlProvider.SelectSingleRecordStore("apmodel", NewProgId.iValue, StoreidCopy.Text.Trim())
            End If
            If Not (iRow Is Nothing) Then
                Belneren.Web.Utility.iMessage.MsgBox(Me, "The programm can't be copied because the [" & NewProgId.iValue & "] already exists!")
                Exit Sub
            End If

            Dim newDs As DataSet = New DataSet()
            newDs.DataSetName = "BelnerenEngineCopy"

            Dim apModelTable As DataTable = New DataTable()
            Dim apModelgTable As DataTable = New DataTable()
            Dim apModelgTabTable As DataTable = New DataTable()

            Dim apFieldTable As DataTable = New DataTable()
            Dim apFieldQueryTable As DataTable = New DataTable()
            Dim apKeyTable As DataTable = New DataTable()


            ' Clone copies only columns and constraints, not rows. Because the copies keep the
            ' source table names, Merge can later match each one to its counterpart.
            apModelTable = DataAccess.iXmlProvider.GetDataTable("apmodel").Clone()
            apModelgTable = DataAccess.iXmlProvider.GetDataTable("apmodelg").Clone()
            apModelgTabTable = DataAccess.iXmlProvider.GetDataTable("apmodelgtab").Clone()

            apFieldTable = DataAccess.iXmlProvider.GetDataTable("apfield").Clone()
            apFieldQueryTable = DataAccess.iXmlProvider.GetDataTable("apfieldquery").Clone()
            apKeyTable = DataAccess.iXmlProvider.GetDataTable("apkey").Clone()

            newDs.Tables.Add(apModelTable)
            newDs.Tables.Add(apModelgTable)
            newDs.Tables.Add(apModelgTabTable)

            newDs.Tables.Add(apFieldTable)
            newDs.Tables.Add(apFieldQueryTable)
            newDs.Tables.Add(apKeyTable)


            'The Main levle
            iRow = DataAccess.iXmlProvider.SelectSingleRecord("apmodel", New Object() {OldProgId.iValue})
            ' When the old program has no apmodel row, nothing has been merged yet, so exiting
            ' here leaves the data untouched.
            If iRow Is Nothing Then
                msg2.Text = Belneren.Web.Utility.iMessage.GetString("GEN010105_COPYFAILURE")
                Exit Sub
            End If

            ' ImportRow copies the row's values along with its RowState.
            apModelTable.ImportRow(iRow)

            ' codept is saved before iRow is reused as the loop variable. A value of "st" limits
            ' the copy to the model and group levels.
            Dim codePt As String = iRow("codept").ToString()
            iRow = Nothing

            'The second lev

            Dim iRows As DataRow() = Nothing
            ' The second level takes the apmodelg rows of the old program, and for each one its
            ' apmodelgtab rows, linked by gid.
            iRows = DataAccess.iXmlProvider.SelectRecords("apmodelg", "pgid='" & OldProgId.iValue & "'")

            For Each iRow In iRows
                apModelgTable.ImportRow(iRow)

                Dim iOldRowTabs As DataRow() = DataAccess.iXmlProvider.SelectRecords("apmodelgtab", "gid='" & iRow("gid") & "'")
                For Each iOldRowTab As DataRow In iOldRowTabs
                    apModelgTabTable.ImportRow(iOldRowTab)
                Next
            Next

            If codePt <> "st" Then
                'The third lev
                iRows = Nothing
                iRows = DataAccess.iXmlProvider.SelectRecords("apfield", "pgid='" & OldProgId.iValue & "'")
                For Each iRow In iRows
                    apFieldTable.ImportRow(iRow)
                Next
                iRows = DataAccess.iXmlProvider.SelectRecords("apfieldquery", "pgid='" & OldProgId.iValue & "'")
                For Each iRow In iRows
                    apFieldQueryTable.ImportRow(iRow)
                Next

                ' apkey rows are found through parentgid, matched against the gids of the rows
                ' returned by GetApChildren.
                For Each iRow In DataAccess.ModularService.GetApChildren(OldProgId.iValue)
                    iRows = DataAccess.iXmlProvider.SelectRecords("apkey", "parentgid='" & iRow("gid") & "'")
                    For Each iOldRow As DataRow In iRows
                        apKeyTable.ImportRow(iOldRow)
                    Next
                Next

            End If

            'After the resource update those gid,
            '注意：由于 for each 的使用，如果有修改详情检查是否有返回值，rowVersion 的问题
            For Each newRow As DataRow In apModelTable.Rows
                newRow("pgid") = NewProgId.iValue
                ' The name is replaced only when a new one was typed; otherwise the copy keeps the
                ' old name.
                If ProgName.iValue <> "" Then newRow("name") = ProgName.iValue
            Next
            For Each newRow As DataRow In apModelgTable.Rows
                Dim oldPreTxt, oldGidTxt As String
                oldPreTxt = newRow("pgid")
                newRow("pgid") = NewProgId.iValue

                oldGidTxt = newRow("gid")
                ' gid is expected to begin with the old pgid, and only that prefix is swapped. For
                ' example, pgid "OLD" with gid "OLD_G1" and new id "NEW" gives "NEW_G1". A gid
                ' shorter than its pgid makes Substring throw.
                newRow("gid") = NewProgId.iValue & oldGidTxt.Substring(oldPreTxt.Length)
            Next
            For Each newRow As DataRow In apModelgTabTable.Rows
                Dim oldPreTxt, oldGidTxt As String
                oldGidTxt = newRow("gid")
                ' apmodelgtab rows carry no pgid, so the prefix length is looked up from each
                ' row's own old gid.
                oldPreTxt = DataAccess.ModularService.GetPgid(oldGidTxt)
                newRow("gid") = NewProgId.iValue & oldGidTxt.Substring(oldPreTxt.Length)
            Next

            If codePt <> "st" Then

                For Each newRow As DataRow In apFieldTable.Rows
                    Dim myGidTxt, myPreTxt As String

                    myPreTxt = newRow("pgid")
                    newRow("pgid") = NewProgId.iValue


                    myGidTxt = newRow("gid")
                    ' Replace substitutes every occurrence of the old pgid within gid, not only
                    ' the leading one. For example, "AB_TAB" with old "AB" and new "NEW" becomes
                    ' "NEW_TAB".
                    newRow("gid") = Replace(myGidTxt, myPreTxt, NewProgId.iValue)
                Next
                For Each newRow As DataRow In apFieldQueryTable.Rows
                    Dim myGidTxt, myPreTxt As String
                    '目前对于eStore 的查询都以主结构为基础，故查询结构的pgid都要改成主结构的pgid
                    myPreTxt = newRow("pgid")
                    newRow("pgid") = NewProgId.iValue

                    myGidTxt = newRow("gid")
                    newRow("gid") = Replace(myGidTxt, myPreTxt, NewProgId.iValue)
                Next

                For Each newRow As DataRow In apKeyTable.Rows
                    Dim myGidTxt, myParentgid As String

                    myParentgid = newRow("parentgid")
                    ' Here the old program id is the text being replaced, rather than a pgid
                    ' column taken from the row.
                    newRow("parentgid") = Replace(myParentgid, OldProgId.iValue, NewProgId.iValue)  '一对多的关系，只须改第二层的gid

                    myGidTxt = newRow("gid")
                    newRow("gid") = Replace(myGidTxt, OldProgId.iValue, NewProgId.iValue)
                Next

            End If

            ' After AcceptChanges every copied row is Unchanged, so merged rows arrive unchanged
            ' in the target. The SetModified call that follows marks each target table's first row
            ' so that the table reads as changed.
            newDs.AcceptChanges()
            Try
                If String.IsNullOrEmpty(StoreidCopy.Text.Trim()) Then
                    ' Merge matches tables by name and rows by primary key; rows whose key matches
                    ' an existing row overwrite its values, and the rest are added.
                    DataAccess.iXmlProvider.ModularDataSet.Merge(newDs)
                    For Each myTable As DataTable In newDs.Tables
                        If newDs.Tables.Contains(myTable.TableName) Then
                            Try
                                ' SetModified throws when the first row is not Unchanged, and
                                ' Rows(0) throws when the table is empty; the empty Catch ignores
                                ' both cases.
                                DataAccess.iXmlProvider.GetDataTable(myTable.TableName).Rows(0).SetModified()
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Else
                    DataAccess.iXmlProvider.GetDataSet(StoreidCopy.Text.Trim()).Merge(newDs)
                    For Each myTable As DataTable In newDs.Tables
                        If newDs.Tables.Contains(myTable.TableName) Then
                            Try
                                DataAccess.iXmlProvider.GetDataSet(StoreidCopy.Text.Trim()).Tables(myTable.TableName).Rows(0).SetModified()
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                End If

                ' newDs is released only after the merge and the marking steps have succeeded.
                newDs.Dispose()

            Catch ex As System.Exception
                msg2.Text = Belneren.Web.Utility.iMessage.GetString("GEN010105_COPYFAILURE") & "<br />" & ex.Message
                Exit Sub
            End Try

            ' The success message is prefixed with the new id in brackets.
            msg2.Text = "[" & NewProgId.iValue & "] " & Belneren.Web.Utility.iMessage.GetString("GEN010105_COPYOK")

        End If
    End Sub
End Class
