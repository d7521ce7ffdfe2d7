' Creates the part records (apmodelg) of a page and the field records (apfield) under each part,
' all through iXmlProvider. AddPgid or EditPgid first stores the page's ids, table names and codes
' in thread-static fields. It then uses the page code to pick which Add methods run. Each grid or
' form Add method inserts one part row, makes it current in _gid and _formtype, and calls
' apfieldSaveKey to give it its key fields. Field lists picked later arrive through apfieldBatch,
' apfieldSaveSel, apfieldSaveSelSpec and apfieldSaveReport, which add missing fields with
' three-digit order numbers; apfieldBatch and apfieldSaveReport also delete fields no longer
' picked. GetFieldName supplies captions from the database catalogue, FieldValues fits each field
' row to the table's columns, and EscapeFilterValue quotes values placed in filter strings.
Imports System.Collections.Specialized
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Namespace Business
''' <summary>
''' Every member is Shared, and the thread-static fields below are the only state. Calls on one
''' thread therefore share it, and whichever grid or form Add method ran last decides what _gid and
''' _formtype hold.
''' </summary>
Public Class AddApmodeg
    ''' <summary>
    ''' These fields are kept per thread, so two requests that run at once each keep their own, and
    ''' they keep their values between calls on the same thread. Each Add method and apfieldSaveKey
    ''' read them, so AddPgid or EditPgid must set them before any Add method runs.
    ''' </summary>
    <ThreadStatic()> Public Shared _pid As String
    <ThreadStatic()> Public Shared _pgid As String
    ''' <summary>
    ''' AddPgid and EditPgid never set _gid. Each grid or form Add method sets it to the gid of the
    ''' part it has just added, so that apfieldSaveKey files the key fields under that part.
    ''' </summary>
    <ThreadStatic()> Public Shared _gid As String
    <ThreadStatic()> Public Shared _tbnamem As String
    <ThreadStatic()> Public Shared _tbnames As String
    ''' <summary>
    ''' Holds the kind of part added last: "g", "f", "bg" or "bf". apfieldSaveKey picks grid or form
    ''' settings for key fields from it, and the report and batch Add methods leave it unchanged.
    ''' </summary>
    <ThreadStatic()> Public Shared _formtype As String
    <ThreadStatic()> Public Shared _codept As String
    <ThreadStatic()> Public Shared _codeap As String
    ''' <summary>
    ''' Stores every argument in the thread-static fields, then adds parts by page code. In each
    ''' pair the grid is added before its form, and head parts come before body parts; head parts
    ''' use tbnamem and body parts use tbnames. A code not listed adds nothing. A failure in any Add
    ''' method propagates and skips the parts after it, and nothing here removes the parts already
    ''' added.
    ''' </summary>
    Public Shared Sub AddPgid(ByVal pid As String, ByVal pgid As String, ByVal tbnamem As String, ByVal tbnames As String, ByVal codeap As String, ByVal codept As String, Optional ByVal depth As Integer = 0)
        _codept = codept
        _codeap = codeap
        _tbnamem = tbnamem
        _tbnames = tbnames
        _pid = pid
        _pgid = pgid
        Select Case _codept
            Case "01", "06", "14", "16", "21"
                AddHeadGrid()
                AddHeadForm()
            Case "02", "07", "09", "10", "11", "13", "18"
                AddHeadGrid()
                AddHeadForm()
                AddBodyGrid()
                AddBodyForm()
            Case "12"
                ' Code "12" adds parts only for the tables it is given. An empty head table means
                ' no parts at all, and a head table without a body table gives only the head grid
                ' and head form.
                If tbnamem <> "" Then
                    AddHeadGrid()
                    AddHeadForm()
                    If tbnames <> "" Then
                        AddBodyGrid()
                        AddBodyForm()
                    End If
                End If
            ' Codes "17" and "20" get a body grid but no body form.
            Case "17", "20"
                AddHeadGrid()
                AddHeadForm()
                AddBodyGrid()
            ' Report and batch codes each add a single part whose gid is the page id itself, and
            ' they add no key fields.
            Case "03"
                AddBatchJob()
            Case "04"
                AddCubeReport()
            Case "05", "22"
                AddReport()
            Case "08"
                AddRSReport()
            Case "15"
                AddCrReport()
            ' Code "19" adds only a head grid, with its key fields.
            Case "19"
                AddHeadGrid()
        End Select

    End Sub
    ''' <summary>
    ''' Sets the same thread-static fields as AddPgid, then adds a part only where no apmodelg row
    ''' with its default gid exists yet, so a second call adds nothing. Codes "01", "06", "14" and
    ''' "16" check only the head form, "17" checks only the body grid, and codes not listed add
    ''' nothing.
    ''' </summary>
    Public Shared Sub EditPgid(ByVal pid As String, ByVal pgid As String, ByVal tbnamem As String, ByVal tbnames As String, ByVal codeap As String, ByVal codept As String)
        _codept = codept
        _codeap = codeap
        _tbnamem = tbnamem
        _tbnames = tbnames
        _pid = pid
        _pgid = pgid
        Select Case _codept
            Case "01", "06", "14", "16"
                ' The gid tested is the default that AddHeadForm builds, so pgid "P7" checks
                ' "P7f". A part added earlier under a CustomGid is not found by this test and
                ' would be added again under the default gid.
                If iXmlProvider.SelectRecords("apmodelg", "gid='" & EscapeFilterValue(_pgid & "f") & "'").Length = 0 Then
                    AddHeadForm()
                End If
            Case "02", "07", "09", "10", "11", "13", "18"
                If iXmlProvider.SelectRecords("apmodelg", "gid='" & EscapeFilterValue(_pgid & "f") & "'").Length = 0 Then
                    AddHeadForm()
                End If
                If iXmlProvider.SelectRecords("apmodelg", "gid='" & EscapeFilterValue(_pgid & "bg") & "'").Length = 0 Then
                    AddBodyGrid()
                End If
                If iXmlProvider.SelectRecords("apmodelg", "gid='" & EscapeFilterValue(_pgid & "bf") & "'").Length = 0 Then
                    AddBodyForm()
                End If
            Case "17"
                If iXmlProvider.SelectRecords("apmodelg", "gid='" & EscapeFilterValue(_pgid & "bg") & "'").Length = 0 Then
                    AddBodyGrid()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Adds the head form part on the head table, under CustomGid or, when none is given, under
    ''' pgid plus "f" (pgid "P7" gives "P7f"). The key values (gid at 6, pgid at 0, pid at 1) go
    ''' into the array passed to AddRecord, and the other settings are written onto the row that
    ''' AddRecord returns. Needs _pgid, _pid, _tbnamem and _codeap set first. It then makes this
    ''' part current and gives it key fields.
    ''' </summary>
    Public Shared Sub AddHeadForm(Optional ByVal CustomGid As String = "")
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        If CustomGid = "" Then CustomGid = _pgid & "f"
        apmodelg(6) = CustomGid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        ' Like the other Add methods, this one rethrows any failure, including one in
        ' apfieldSaveKey, so AddPgid stops there.
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            ' The value "f" written at index 25 is one of the values that apfieldSaveSel and
            ' apfieldSaveSelSpec later compare with the formtype of this gid.
            workdr(4) = _tbnamem
            workdr(7) = "1"
            workdr(8) = "1"
            workdr(9) = "1"
            workdr(11) = "1"
            workdr(16) = "1"
            workdr(24) = "1"
            workdr(25) = "f"
            workdr(26) = _codeap
            ' A comma-separated list of part names. The head grid lists "headform", the body grid
            ' lists "bodyform" and the body form lists none.
            workdr(27) = "bodygrid,bodyform"
            ' _gid and _formtype are set only after AddRecord succeeds and before apfieldSaveKey,
            ' which reads both. If AddRecord throws, they keep the previous part's values.
            _gid = CustomGid
            _formtype = "f"
            apfieldSaveKey(_tbnamem)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Adds the head grid part on the head table, under pgid plus "g" by default. Because _formtype
    ''' becomes "g", apfieldSaveKey makes each of its key fields a query field.
    ''' </summary>
    Public Shared Sub AddHeadGrid(Optional ByVal CustomGid As String = "")
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        If CustomGid = "" Then CustomGid = _pgid & "g"
        apmodelg(6) = CustomGid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            workdr(4) = _tbnamem
            workdr(5) = ""
            workdr(7) = "1"
            workdr(8) = "1"
            workdr(10) = "1"
            workdr(11) = "1"
            workdr(12) = "1"
            workdr(16) = "1"
            workdr(17) = "1"
            workdr(23) = "10"
            workdr(25) = "g"
            workdr(26) = _codeap
            workdr(27) = "headform"
            _gid = CustomGid
            _formtype = "g"
            apfieldSaveKey(_tbnamem)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Takes the same steps as AddHeadForm, but on the body table tbnames and under pgid plus "bf".
    ''' Its key fields get form settings, so apfieldSaveKey clears their index 38.
    ''' </summary>
    Public Shared Sub AddBodyForm(Optional ByVal CustomGid As String = "")
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        If CustomGid = "" Then CustomGid = _pgid & "bf"
        apmodelg(6) = CustomGid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            workdr(4) = _tbnames
            workdr(7) = "1"
            workdr(8) = "1"
            workdr(9) = "1"
            workdr(11) = "1"
            workdr(15) = "1"
            workdr(24) = "1"
            workdr(25) = "bf"
            workdr(26) = _codeap
            workdr(27) = ""
            _gid = CustomGid
            _formtype = "bf"
            apfieldSaveKey(_tbnames)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Takes the same steps as AddHeadGrid, but on the body table and under pgid plus "bg". Its key
    ''' fields get only index 23 set to "1", not the query settings of the head grid.
    ''' </summary>
    Public Shared Sub AddBodyGrid(Optional ByVal CustomGid As String = "")
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        If CustomGid = "" Then CustomGid = _pgid & "bg"
        apmodelg(6) = CustomGid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            workdr(4) = _tbnames
            workdr(5) = ""
            workdr(7) = "1"
            workdr(8) = "1"
            workdr(11) = "1"
            workdr(12) = "1"
            workdr(17) = "1"
            workdr(23) = "10"
            workdr(25) = "bg"
            workdr(26) = _codeap
            workdr(27) = "bodyform"
            _gid = CustomGid
            _formtype = "bg"
            apfieldSaveKey(_tbnames)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Adds one report part whose gid is the page id, with no table and no fields. Unlike the grid
    ''' and form methods, it puts every value into the 33-slot array before AddRecord, including the
    ''' page code at index 32, and writes nothing onto the returned row. _gid and _formtype stay as
    ''' they were.
    ''' </summary>
    Public Shared Sub AddReport()
        Dim apmodelg(32) As Object
        For i As Integer = 0 To 32
            apmodelg(i) = Nothing
        Next
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        apmodelg(4) = ""
        apmodelg(6) = _pgid
        apmodelg(25) = "r"
        apmodelg(26) = _codeap
        apmodelg(13) = "1"
        apmodelg(10) = "1"
        apmodelg(12) = "1"
        apmodelg(32) = _codept
        Try
            iXmlProvider.AddRecord("apmodelg", apmodelg)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Adds a part of kind "rs" on the head table, with gid equal to pgid, the fixed code "01" at
    ''' index 26, and "08" at index 32, which is the code that selects this method in AddPgid. The
    ''' 28-slot array ends at index 27, so index 32 is written onto the returned row instead. No key
    ''' fields are added.
    ''' </summary>
    Public Shared Sub AddRSReport()
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        apmodelg(6) = _pgid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            workdr(4) = _tbnamem
            workdr(10) = "1"
            workdr(12) = "1"
            workdr(13) = "1"
            workdr(25) = "rs"
            workdr(26) = "01"
            workdr(32) = "08"
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Takes the same steps as AddRSReport, with kind "cr" and code "15" at index 32.
    ''' </summary>
    Public Shared Sub AddCrReport()
        Dim workdr As DataRow
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        apmodelg(6) = _pgid
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        Try
            workdr = iXmlProvider.AddRecord("apmodelg", apmodelg)
            workdr(4) = _tbnamem
            workdr(10) = "1"
            workdr(12) = "1"
            workdr(13) = "1"
            workdr(25) = "cr"
            workdr(26) = "01"
            workdr(32) = "15"
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Adds a part of kind "tj" on the head table, with gid pgid and every value in the array
    ''' before AddRecord. When fields are picked for this part later, apfieldSaveSel and
    ''' apfieldSaveSelSpec apply their query rules to it.
    ''' </summary>
    Public Shared Sub AddCubeReport()
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        apmodelg(4) = _tbnamem
        apmodelg(6) = _pgid
        apmodelg(25) = "tj"
        apmodelg(26) = "01"
        apmodelg(10) = "1"
        Try
            iXmlProvider.AddRecord("apmodelg", apmodelg)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Adds a part of kind "b" with no table and gid pgid. No fields are made for it here.
    ''' </summary>
    Public Shared Sub AddBatchJob()
        Dim apmodelg(27) As Object
        For i As Integer = 0 To 27
            apmodelg(i) = Nothing
        Next
        apmodelg(0) = _pgid
        apmodelg(1) = _pid
        apmodelg(4) = ""
        apmodelg(6) = _pgid
        apmodelg(9) = "1"
        apmodelg(10) = "1"
        apmodelg(25) = "b"
        apmodelg(26) = _codeap
        Try
            iXmlProvider.AddRecord("apmodelg", apmodelg)
        Catch ex As Exception
            Throw ex
        End Try
        apmodelg = Nothing
    End Sub
    ''' <summary>
    ''' Makes the fields of part gid match SelectedValues. Each listed fid without a field is added,
    ''' each existing field not listed is deleted, and listed fields already present are left as
    ''' they are. NV maps each fid to a .NET type name as DataType.ToString gives it. Returns the
    ''' fids whose add failed, each followed by a comma (for example "a,b,"), or "" when every add
    ''' succeeds.
    ''' </summary>
    Public Shared Function apfieldBatch(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal SelectedValues() As String, ByVal NV As NameValueCollection) As String
        Dim ErrFields As String
        Dim FieldsIn As String
        Dim porder As Integer
        Dim ErrorFlag As Boolean = True
        Dim apfield(63) As Object
        ' porder starts at 10 and is raised before each new field. On a part with no fields the
        ' first new one is therefore "020", and on a part whose highest porder is "050" the next
        ' is "060".
        porder = 10
        ErrFields = ""
        apfield(0) = pid
        apfield(1) = pgid
        apfield(2) = ""
        apfield(3) = ""
        apfield(4) = ""
        apfield(5) = gid
        apfield(6) = "000"
        apfield(7) = "01"
        apfield(8) = "1"
        apfield(9) = ""
        apfield(10) = ""
        apfield(11) = ""
        apfield(12) = "0"
        apfield(13) = ""
        apfield(14) = "0"
        apfield(15) = Nothing
        apfield(16) = "1" 'allownull
        apfield(17) = "0" 'isquery
        apfield(18) = ""
        apfield(19) = ""
        apfield(20) = ""
        apfield(21) = ""
        apfield(22) = "0"  'IsDisplayqr
        apfield(23) = "0"
        apfield(24) = ""
        apfield(25) = ""
        apfield(26) = ""
        apfield(27) = ""
        apfield(28) = ""
        apfield(29) = ""
        apfield(30) = "0"
        apfield(31) = "0"
        apfield(32) = ""
        apfield(33) = ""
        apfield(34) = ""
        apfield(35) = ""
        apfield(38) = "1"
        apfield(39) = ""
        apfield(40) = ""
        apfield(41) = ""
        apfield(42) = ""
        apfield(43) = "1"
        apfield(44) = "0"
        apfield(45) = "0"
        apfield(49) = "0"
        apfield(50) = ""
        apfield(51) = ""
        apfield(52) = "1"
        apfield(53) = "1"
        apfield(54) = ""
        apfield(55) = "01"
        apfield(56) = ""
        apfield(57) = ""
        apfield(58) = "0"
        apfield(59) = ""
        apfield(60) = "1"
        apfield(61) = ""
        apfield(62) = ""
        apfield(63) = "000"  'porderg
        Dim proworder() As DataRow

        Try
            ' Reads the fields of gid, highest porder first; a stored "050" converts to 50. An
            ' empty result makes proworder(0) throw, the exception is swallowed, and porder keeps
            ' its start value.
            proworder = iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "'", "porder desc")
            If Not proworder Is Nothing Then porder = proworder(0).Item("porder")
            proworder = Nothing
        Catch ex As Exception

        End Try
        FieldsIn = ""
        ' Empty entries are skipped. Every non-empty fid goes into FieldsIn, even one that already
        ' has a field, so the delete at the end keeps that field.
        For Each fid As String In SelectedValues
            If fid <> "" Then
                If FieldsIn = "" Then
                    FieldsIn = FieldsIn & "'" & EscapeFilterValue(fid) & "'"
                Else
                    FieldsIn = FieldsIn & ",'" & EscapeFilterValue(fid) & "'"
                End If
                ' Only a fid without a field in gid is added, and porder advances only here, so
                ' fids that are skipped use no number.
                If iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "' and fid='" & EscapeFilterValue(fid) & "'").Length = 0 Then
                    porder += 10
                    apfield(2) = fid
                    ' A fid that is missing from NV yields Nothing and falls to the default
                    ' "string".
                    Dim strColumnType As String = NV(fid)
                    Select Case strColumnType
                        Case "System.String", "System.Char", "System.Object", "System.Guid"
                            'stringType
                            apfield(36) = "string"
                        Case "System.Decimal", "System.Double", "System.Single"
                            'numricType
                            apfield(36) = "numeric"
                        Case "System.DateTime"
                            'date time
                            apfield(36) = "date"
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                            apfield(36) = "numeric"
                        Case Else
                            apfield(36) = "string"
                    End Select
                    ' Here the caption is the fid itself; GetFieldName is not called.
                    apfield(37) = fid
                    ' Right keeps the last three digits, so 60 gives "060", while 1000 would give
                    ' "000".
                    apfield(6) = Right("000" & porder.ToString(), 3)
                    Try
                        iXmlProvider.AddRecord("apfield", FieldValues(apfield))
                    Catch ex As Exception
                        ' A failed add is logged and noted, and the loop goes on. The apfield
                        ' array still holds the previous fid's values, which is why indexes 2, 6,
                        ' 36 and 37 are set again for each add.
                        ErrFields = ErrFields & fid & ","
                        iMessage.ErrMsgLog(fid)
                    End Try
                End If
            End If
        Next
        ' FieldsIn is the in-list here. When SelectedValues holds no non-empty fid, every field
        ' of gid is deleted.
        If FieldsIn = "" Then
            iXmlProvider.DeleteRecords("apfield", "gid='" & EscapeFilterValue(gid) & "'")
        Else
            ' The delete runs after all the adds. For example, FieldsIn "'a','b'" deletes every
            ' field of gid other than a and b.
            iXmlProvider.DeleteRecords("apfield", "gid='" & EscapeFilterValue(gid) & "' and fid not in(" & FieldsIn & ")")
        End If
        Return ErrFields
    End Function
    ''' <summary>
    ''' Adds a field record for each primary-key column of tbname that gid _gid does not have yet.
    ''' They are numbered "010", "020", and so on, in key order. A table without a primary key gets
    ''' no fields. A failed add does not stop the loop, but an exception is thrown once it ends.
    ''' </summary>
    Private Shared Sub apfieldSaveKey(ByVal tbname As String)
        ' A virtual table of the spec store (aptable) is no database table: its key fields are its
        ' aptablefields marked fkeys "1", added as the spec path adds picked fields.
        If iXmlProvider.SelectSingleRecord("aptable", tbname) IsNot Nothing Then
            Dim keys As New List(Of String)
            For Each keyrow As DataRow In iXmlProvider.SelectRecords("aptablefields", "tbid='" & EscapeFilterValue(tbname) & "' and fkeys='1'")
                keys.Add(keyrow("fid"))
            Next
            ' Passes the spec key fids as the picked fields, with tjcode "", so apfieldSaveSelSpec
            ' applies its own key rules from the part's formtype. It reads the part row by gid, so
            ' the Add method must have added that row first. Any exception it raises escapes both
            ' this method and the calling Add method.
            apfieldSaveSelSpec(_pid, _pgid, _gid, tbname, keys.ToArray, "")
            Return
        End If
        Dim objDBHelperGen As BaseDataProvider
        Dim tb As DataTable
        Dim strSelAllFields As String = ""
        Dim MaxLength As Integer
        Dim ftype As String
        Dim qstrings() As Object
        Dim porder As Integer
        Dim ErrorFlag As Boolean = True
        ftype = ModularService.GetFormType(_gid)
        Dim ColumnType As String
        Dim apfield(62) As Object
        porder = 10
        ' The provider is disposed as soon as the schema is fetched; only tb is used below. Of tb,
        ' only the columns, their types, MaxLength and PrimaryKey are read.
        objDBHelperGen = DbSelector.GetDbClass()
        tb = objDBHelperGen.GetDataTableSchemaOnly(tbname)
        objDBHelperGen.Dispose()
        ' These are defaults shared by every key field. The slots that change per column are reset
        ' inside the loop, because the same array is reused for each column.
        apfield(0) = _pid
        apfield(1) = _pgid
        apfield(3) = ""
        apfield(4) = ""
        apfield(5) = _gid
        apfield(7) = "01"
        apfield(8) = "1"
        apfield(9) = ""
        apfield(10) = ""
        apfield(11) = ""
        apfield(12) = "0"
        apfield(13) = ""
        apfield(14) = "0"
        apfield(15) = ""
        apfield(16) = ""
        apfield(17) = "0"
        apfield(18) = ""
        apfield(19) = ""
        apfield(20) = ""
        apfield(21) = ""
        apfield(22) = "0"
        apfield(23) = "0"
        apfield(24) = ""
        apfield(25) = ""
        apfield(26) = ""
        apfield(27) = ""
        apfield(28) = ""
        apfield(29) = ""
        apfield(30) = "0"
        apfield(31) = "0"
        apfield(32) = ""
        apfield(33) = ""
        apfield(34) = ""
        apfield(35) = ""
        apfield(38) = "1"
        apfield(39) = ""
        apfield(40) = ""
        apfield(41) = ""
        apfield(42) = ""
        apfield(43) = "1"
        apfield(44) = "0"
        apfield(45) = "0"
        apfield(49) = "0"
        apfield(50) = ""
        apfield(51) = ""
        apfield(52) = "1"
        apfield(53) = "1"
        apfield(54) = ""
        apfield(55) = "01"
        apfield(56) = ""
        apfield(57) = ""
        apfield(58) = "0"
        apfield(59) = ""
        apfield(60) = "1"
        apfield(61) = ""
        apfield(62) = ""
        ' qstrings holds the apfield key in the order fid, gid.
        ReDim qstrings(1)

        For Each column As DataColumn In tb.PrimaryKey
            qstrings(0) = column.ColumnName
            qstrings(1) = _gid
            ' A key column that already has a field on this part is skipped and uses no order
            ' number.
            If iXmlProvider.SelectSingleRecord("apfield", qstrings) Is Nothing Then
                apfield(2) = column.ColumnName
                ' The caption comes from GetFieldName, which falls back to the column name when
                ' the catalogue has none; index 62 gets the same text.
                apfield(37) = GetFieldName(column.ColumnName, tbname)
                apfield(62) = apfield(37)
                apfield(6) = Right("000" & porder.ToString(), 3)
                ColumnType = tb.Columns(column.ColumnName).DataType.ToString
                Select Case ColumnType
                    Case "System.String", "System.Char", "System.Object", "System.Guid"
                        'stringType
                        apfield(36) = "string"
                    Case "System.Decimal", "System.Double", "System.Single"
                        'numricType
                        apfield(36) = "numeric"
                    Case "System.DateTime"
                        'date time
                        apfield(36) = "date"
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                        apfield(36) = "numeric"
                    Case Else
                        ' Unlike apfieldBatch, an unknown type leaves index 36 as Nothing, which
                        ' FieldValues stores as "". A System.Byte[] column, for example, gets "".
                        apfield(36) = Nothing
                End Select
                ' These slots are reset to the plain defaults before the part-kind rules run,
                ' because the array still carries the previous column's settings.
                apfield(17) = "0"
                apfield(23) = "0"
                apfield(18) = ""
                apfield(13) = ""
                apfield(22) = "0"
                apfield(38) = "1"
                ' On a head grid a key column becomes a query field, with index 17 (isquery) and
                ' index 22 (IsDisplayqr) set to "1", as labelled in apfieldBatch. On a body grid
                ' only index 23 is set, and on either form index 38 is cleared.
                If _formtype = "g" Then
                    apfield(17) = "1"
                    apfield(23) = "1"
                    apfield(18) = "02"
                    apfield(13) = "06"
                    apfield(22) = "1"
                End If
                If _formtype = "bg" Then
                    apfield(23) = "1"
                End If
                If _formtype = "f" Or _formtype = "bf" Then
                    apfield(38) = "0"
                End If
                ' The width tier comes from MaxLength: up to 30 gives 1, 31 to 60 gives 3, and
                ' above 60 gives 5, so a length of 50 gives 3. DataColumn.MaxLength is -1 for
                ' columns without a length, such as numbers, so those get 1.
                MaxLength = tb.Columns(column.ColumnName).MaxLength
                If MaxLength <= 30 Then
                    apfield(43) = 1
                ElseIf MaxLength > 30 And MaxLength <= 60 Then
                    apfield(43) = 3
                ElseIf MaxLength > 60 Then
                    apfield(43) = 5
                End If
                Try
                    ' A ConstraintException records the column name for the message. Any failure
                    ' clears ErrorFlag, but the loop still goes on to the next key column.
                    iXmlProvider.AddRecord("apfield", FieldValues(apfield))
                Catch ex As ConstraintException
                    strSelAllFields = strSelAllFields & column.ColumnName & ","
                    ErrorFlag = False
                Catch ex As Exception
                    ErrorFlag = False
                End Try
                ' porder advances after every attempted add, failed or not, so a failed key still
                ' uses up its number.
                porder += 10
            End If

        Next
        tb.Dispose()
        apfield = Nothing
        ' The message is the failed names, each followed by a comma, then Save_Failed, for example
        ' "id," plus that text. When only other exceptions occurred, it is Save_Failed alone. The
        ' apmodelg row that was already added stays in place.
        If Not ErrorFlag Then
            Throw New Exception(strSelAllFields & iMessage.GetString("Save_Failed"))
        End If
    End Sub
    Public Shared Function apfieldSaveSelSpec(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal tbname As String, ByVal SelectedValues() As String, ByVal tjcode As String) As String
        Dim MaxLength As Integer
        Dim apfield(62) As Object
        Dim porder As Integer = 0
        Dim strSelAllFields As String = ""
        Dim ErrorFlag As Boolean = True
        Dim proworder() As DataRow
        ' Reads the part row for gid; its formtype chooses the rules below. Existing fields of gid
        ' are neither changed nor deleted here.
        Dim workdr As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)
        apfield(0) = pid
        apfield(1) = pgid
        apfield(3) = ""
        apfield(4) = ""
        apfield(5) = gid
        apfield(7) = "01"
        apfield(8) = "1"
        apfield(9) = ""
        apfield(10) = ""
        apfield(11) = ""
        apfield(12) = "0"
        apfield(13) = ""
        apfield(14) = "0"
        apfield(15) = Nothing
        apfield(16) = ""
        apfield(17) = "0"
        apfield(18) = ""
        apfield(19) = ""
        apfield(20) = ""
        apfield(21) = ""
        apfield(22) = "0"
        apfield(23) = "0"
        apfield(24) = ""
        apfield(25) = ""
        apfield(26) = ""
        apfield(27) = ""
        apfield(28) = ""
        apfield(29) = ""
        apfield(30) = "0"
        apfield(31) = "0"
        apfield(32) = ""
        apfield(33) = ""
        apfield(34) = ""
        apfield(35) = ""
        apfield(36) = "string"
        apfield(38) = "1"
        apfield(39) = ""
        apfield(40) = ""
        apfield(41) = ""
        apfield(42) = ""
        apfield(43) = "1"
        apfield(44) = "0"
        apfield(45) = "0"
        apfield(49) = "0"
        apfield(50) = ""
        apfield(51) = ""
        apfield(52) = "1"
        apfield(53) = "1"
        apfield(54) = ""
        apfield(55) = "01"
        apfield(56) = ""
        apfield(57) = ""
        apfield(58) = "0"
        apfield(59) = ""
        apfield(60) = "1"
        apfield(61) = ""
        apfield(62) = ""
        Dim ftype As String = ""
        Try
            proworder = iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "'", "porder desc")
            ' Numbering continues from the highest porder of gid plus 10, so "030" leads to "040".
            ' With no fields yet, the read throws, the exception is swallowed, and numbering
            ' starts at "010".
            If Not proworder Is Nothing Then porder = proworder(0).Item("porder")
            proworder = Nothing
        Catch ex As Exception
        End Try
        porder += 10
        Dim qstrings(1) As Object
        For Each column As String In SelectedValues
            qstrings(0) = column
            qstrings(1) = gid
            ' (fid, gid) is the apfield key. A column that already has a field on the part is
            ' skipped and uses no number.
            If iXmlProvider.SelectSingleRecord("apfield", qstrings) Is Nothing Then
                ' The same qstrings array is reused as the aptablefields key, in the order table,
                ' fid. A column without an aptablefields row leaves aptableWdr as Nothing, and the
                ' next read from it throws.
                qstrings(0) = tbname
                qstrings(1) = column
                Dim aptableWdr As DataRow = iXmlProvider.SelectSingleRecord("aptablefields", qstrings)
                apfield(2) = column
                Dim strfname As String = aptableWdr.Item("fname")
                apfield(37) = strfname
                apfield(62) = strfname
                apfield(6) = Right("000" & porder.ToString(), 3)
                ' These slots are reset for each column, because the array still holds the
                ' settings of the previous column.
                apfield(17) = "0"
                apfield(23) = "0"
                apfield(18) = ""
                apfield(13) = ""
                apfield(22) = "0"
                apfield(38) = "1"
                ftype = aptableWdr.Item("ftype")
                ' Types are SQL type names from the spec, compared in lower case, so "NVarChar"
                ' gives "string". Integer, bit, image and binary types all count as numeric, and
                ' unknown names count as string.
                Select Case LCase(ftype)
                    Case "nvarchar", "char", "nchar", "varchar", "ntext", "text"
                        'stringType
                        apfield(36) = "string"
                    Case "decimal", "float", "money", "numeric", "real", "smallmoney"
                        'numricType
                        apfield(36) = "numeric"
                    Case "int", "image", "smallint", "tinyint", "bigint", "binary", "bit"
                        apfield(36) = "numeric"
                    Case "datetime", "smalldatetime"
                        apfield(36) = "date"
                    Case Else
                        apfield(36) = "string"
                End Select
                ' On "tj" and "rs" parts every new field gets index 22 set to "1". With tjcode "1"
                ' it also becomes a query field, with index 18 "02" and index 13 "06"; any other
                ' tjcode keeps it out of the query.
                If workdr("formtype") = "tj" OrElse workdr("formtype") = "rs" Then
                    If tjcode = "1" Then
                        apfield(17) = "1"
                        apfield(18) = "02"
                        apfield(13) = "06"
                        apfield(22) = "1"
                    Else
                        apfield(17) = "0"
                        apfield(18) = ""
                        apfield(13) = ""
                        apfield(22) = "1"
                    End If
                End If
                ' Key rules apply only to spec columns with fkeys "1" on grid or form parts. They
                ' set the same slots that apfieldSaveKey sets for each part kind.
                If (workdr("formtype") = "f" Or workdr("formtype") = "bf" Or workdr("formtype") = "g" Or workdr("formtype") = "bg") AndAlso aptableWdr("fkeys") = "1" Then
                    If workdr("formtype") = "g" Then
                        apfield(17) = "1"
                        apfield(23) = "1"
                        apfield(18) = "02"
                        apfield(13) = "06"
                        apfield(22) = "1"
                    End If
                    If workdr("formtype") = "bg" Then
                        apfield(23) = "1"
                    End If
                    If workdr("formtype") = "f" Or workdr("formtype") = "bf" Then
                        apfield(38) = "0"
                    End If
                End If
                ' Only form parts get a width tier, taken from the spec's flength, so 80 gives 5.
                ' On other parts index 43 keeps "1".
                If workdr("formtype") = "f" Or workdr("formtype") = "bf" Then
                    MaxLength = aptableWdr.Item("flength")
                    If MaxLength <= 30 Then
                        apfield(43) = 1
                    ElseIf MaxLength > 30 And MaxLength <= 60 Then
                        apfield(43) = 3
                    ElseIf MaxLength > 60 Then
                        apfield(43) = 5
                    End If
                End If
                Try
                    ' Both catches rethrow, so the first failed add ends the loop; the fields
                    ' added before it stay. As a result, ErrorFlag is never cleared, and any
                    ' normal return gives "".
                    iXmlProvider.AddRecord("apfield", FieldValues(apfield))
                Catch ex As ConstraintException
                    Throw ex
                Catch ex As Exception
                    Throw ex
                End Try
                porder += 10
            End If
        Next
        apfield = Nothing
        If ErrorFlag Then
            Return ""
        Else
            If strSelAllFields = "" Then
                Return iMessage.GetString("Save_Failed")
            Else
                Return Left(strSelAllFields, Len(strSelAllFields) - 1) & iMessage.GetString("Save_Failed")
            End If
        End If
    End Function
    ''' <summary>
    ''' Takes the same steps as apfieldSaveSelSpec, but for a database table: the type, key flag and
    ''' length come from the table schema, and the caption comes from GetFieldName. A picked name
    ''' that is not a column of tbname makes tb.Columns(column) return Nothing, and the type read
    ''' then throws. Failed adds rethrow, so any normal return gives "".
    ''' </summary>
    Public Shared Function apfieldSaveSel(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal tbname As String, ByVal SelectedValues() As String, ByVal tjcode As String) As String
        Dim MaxLength As Integer
        Dim apfield(62) As Object
        Dim porder As Integer = 0
        Dim strSelAllFields As String = ""
        Dim ErrorFlag As Boolean = True
        Dim objDBHelperGen As BaseDataProvider
        Dim tb As DataTable
        Dim proworder() As DataRow
        ' Kept so that tjcode can be restored for each column after a type case has overwritten
        ' it.
        Dim callerTjcode As String = tjcode
        objDBHelperGen = DbSelector.GetDbClass()
        tb = objDBHelperGen.GetDataTableSchemaOnly(tbname)
        objDBHelperGen.Dispose()
        Dim workdr As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)
        apfield(0) = pid
        apfield(1) = pgid
        apfield(3) = ""
        apfield(4) = ""
        apfield(5) = gid
        apfield(7) = "01"
        apfield(8) = "1"
        apfield(9) = ""
        apfield(10) = ""
        apfield(11) = ""
        apfield(12) = "0"
        apfield(13) = ""
        apfield(14) = "0"
        apfield(15) = Nothing
        apfield(16) = ""
        apfield(17) = "0"
        apfield(18) = ""
        apfield(19) = ""
        apfield(20) = ""
        apfield(21) = ""
        apfield(22) = "0"
        apfield(23) = "0"
        apfield(24) = ""
        apfield(25) = ""
        apfield(26) = ""
        apfield(27) = ""
        apfield(28) = ""
        apfield(29) = ""
        apfield(30) = "0"
        apfield(31) = "0"
        apfield(32) = ""
        apfield(33) = ""
        apfield(34) = ""
        apfield(35) = ""
        apfield(36) = "string"
        apfield(38) = "1"
        apfield(39) = ""
        apfield(40) = ""
        apfield(41) = ""
        apfield(42) = ""
        apfield(43) = "1"
        apfield(44) = "0"
        apfield(45) = "0"
        apfield(49) = "0"
        apfield(50) = ""
        apfield(51) = ""
        apfield(52) = "1"
        apfield(53) = "1"
        apfield(54) = ""
        apfield(55) = "01"
        apfield(56) = ""
        apfield(57) = ""
        apfield(58) = "0"
        apfield(59) = ""
        apfield(60) = "1"
        apfield(61) = ""
        apfield(62) = ""
        Dim ftype As String = ""
        Try
            proworder = iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "'", "porder desc")
            If Not proworder Is Nothing Then porder = proworder(0).Item("porder")
            proworder = Nothing
        Catch ex As Exception

        End Try
        porder += 10
        Dim qstrings(1) As Object
        For Each column As String In SelectedValues
            qstrings(0) = column
            qstrings(1) = gid
            If iXmlProvider.SelectSingleRecord("apfield", qstrings) Is Nothing Then
                ' Restored first, so a column of an unlisted type uses the caller's value rather
                ' than the previous column's.
                tjcode = callerTjcode
                apfield(2) = column
                ' The caption is trimmed. GetFieldName gives the column name when the catalogue
                ' has none or the query fails.
                Dim strfname As String = Trim(GetFieldName(column, tbname))
                apfield(37) = strfname
                apfield(62) = strfname
                apfield(6) = Right("000" & porder.ToString(), 3)
                apfield(17) = "0"
                apfield(23) = "0"
                apfield(18) = ""
                apfield(13) = ""
                apfield(22) = "0"
                apfield(38) = "1"
                ftype = tb.Columns(column).DataType.ToString
                Select Case ftype
                    Case "System.String", "System.Char", "System.Object", "System.Guid"
                        'stringType
                        apfield(36) = "string"
                        ' The caller's tjcode is overwritten for each column. On "tj" and "rs"
                        ' pages, strings and dates become query fields and numbers do not. For any
                        ' other type, tjcode keeps the caller's value.
                        tjcode = "1"
                    Case "System.Decimal", "System.Double", "System.Single"
                        'numricType
                        apfield(36) = "numeric"
                        tjcode = "0"
                    Case "System.DateTime"
                        'date time
                        apfield(36) = "date"
                        tjcode = "1"
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                        apfield(36) = "numeric"
                        tjcode = "0"
                    Case Else
                        apfield(36) = Nothing
                End Select
                If workdr("formtype") = "tj" OrElse workdr("formtype") = "rs" Then
                    If tjcode = "1" Then
                        apfield(17) = "1"
                        apfield(18) = "02"
                        apfield(13) = "06"
                        apfield(22) = "1"
                    Else
                        apfield(17) = "0"
                        apfield(18) = ""
                        apfield(13) = ""
                        apfield(22) = "1"
                    End If
                End If
                ' A column counts as a key when its name equals the ColumnName of a PrimaryKey
                ' column in the schema.
                If workdr("formtype") = "f" Or workdr("formtype") = "bf" Or workdr("formtype") = "g" Or workdr("formtype") = "bg" Then
                    Dim ColumnKey As DataColumn
                    For Each ColumnKey In tb.PrimaryKey
                        If column = ColumnKey.ColumnName Then
                            If workdr("formtype") = "g" Then
                                apfield(17) = "1"
                                apfield(23) = "1"
                                apfield(18) = "02"
                                apfield(13) = "06"
                                apfield(22) = "1"
                            End If
                            If workdr("formtype") = "bg" Then
                                apfield(23) = "1"
                            End If
                            If workdr("formtype") = "f" Or workdr("formtype") = "bf" Then
                                apfield(38) = "0"
                            End If
                        End If
                    Next
                End If
                ' Only form parts get a width tier: up to 30 gives 1, 31 to 60 gives 3, above 60
                ' gives 5. A non-string column reports MaxLength -1 and so gets 1.
                If workdr("formtype") = "f" Or workdr("formtype") = "bf" Then
                    MaxLength = tb.Columns(column).MaxLength
                    If MaxLength <= 30 Then
                        apfield(43) = 1
                    ElseIf MaxLength > 30 And MaxLength <= 60 Then
                        apfield(43) = 3
                    ElseIf MaxLength > 60 Then
                        apfield(43) = 5
                    End If
                End If
                Try
                    iXmlProvider.AddRecord("apfield", FieldValues(apfield))
                Catch ex As ConstraintException
                    Throw ex
                Catch ex As Exception
                    Throw ex
                End Try
                porder += 10
            End If
        Next
        tb.Dispose()
        apfield = Nothing
        If ErrorFlag Then
            Return ""
        Else
            If strSelAllFields = "" Then
                Return iMessage.GetString("Save_Failed")
            Else
                Return Left(strSelAllFields, Len(strSelAllFields) - 1) & iMessage.GetString("Save_Failed")
            End If
        End If
    End Function
    ''' <summary>
    ''' Makes the fields of report part gid match two lists: SelectedValues holds the shown fields
    ''' and QueryFields the query fields, and a fid may appear in both. New fids are added, existing
    ''' fields have their query and display flags updated, and fields in neither list are deleted at
    ''' the end. NVFieldsType maps fids to .NET type names. Returns "" or a Save_Failed message.
    ''' </summary>
    Public Shared Function apfieldSaveReport(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal tbname As String, ByVal SelectedValues() As String, ByVal QueryFields() As String, ByVal NVFieldsType As NameValueCollection) As String
        Dim apfield(63) As Object
        Dim porder As Integer = 0
        Dim porderg As Integer = 0
        Dim strSelAllFields As String = ""
        Dim ErrorFlag As Boolean = True
        Dim objDBHelperGen As BaseDataProvider
        objDBHelperGen = DbSelector.GetDbClass()
        objDBHelperGen.Dispose()
        Dim workdr As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)
        apfield(0) = pid
        apfield(1) = pgid
        apfield(3) = ""
        apfield(4) = ""
        apfield(5) = gid
        apfield(7) = "01"
        apfield(8) = "1"
        apfield(9) = ""
        apfield(10) = ""
        apfield(11) = ""
        apfield(12) = "0"
        apfield(13) = ""
        apfield(14) = "0"
        apfield(15) = Nothing
        apfield(16) = ""
        apfield(17) = "0"
        apfield(18) = ""
        apfield(19) = ""
        apfield(20) = ""
        apfield(21) = ""
        apfield(22) = "0"
        apfield(23) = "0"
        apfield(24) = ""
        apfield(25) = ""
        apfield(26) = ""
        apfield(27) = ""
        apfield(28) = ""
        apfield(29) = ""
        apfield(30) = "0"
        apfield(31) = "0"
        apfield(32) = ""
        apfield(33) = ""
        apfield(34) = ""
        apfield(35) = ""
        apfield(36) = "string"
        apfield(38) = "1"
        apfield(39) = ""
        apfield(40) = ""
        apfield(41) = ""
        apfield(42) = ""
        apfield(43) = "1"
        apfield(44) = "0"
        apfield(45) = "0"
        apfield(49) = "0"
        apfield(50) = ""
        apfield(51) = ""
        apfield(52) = "1"
        apfield(53) = "1"
        apfield(54) = ""
        apfield(55) = "01"
        apfield(56) = ""
        apfield(57) = ""
        apfield(58) = "0"
        apfield(59) = ""
        apfield(60) = "1"
        apfield(61) = ""
        apfield(62) = ""
        apfield(63) = "000"
        Dim ftype As String = ""
        Dim proworder() As DataRow
        Dim proworderg() As DataRow
        Try
            ' porder continues from the highest porder among shown fields, and porderg from the
            ' highest porderg among fields with IsDisplayqr "1". Each starts at 10 when nothing
            ' matches, because the empty read throws and the exception is swallowed.
            proworder = iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "' and isdisplay='1'", "porder desc")
            If Not proworder Is Nothing Then porder = proworder(0).Item("porder")
            proworder = Nothing
        Catch ex As Exception

        End Try
        porder += 10
        Try
            proworderg = iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "' and isdisplayqr='1'", "porderg desc")
            If Not proworderg Is Nothing Then porderg = proworderg(0).Item("porderg")
            proworderg = Nothing
        Catch ex As Exception

        End Try
        porderg += 10
        Dim qstrings(1) As Object
        Dim qnum As Integer = 0
        Dim alfields As New ArrayList
        ' alfields first gets the non-blank selected fids, then the non-blank query fids that are
        ' not in SelectedValues.
        For Each selFid As String In SelectedValues
            If Trim(selFid) <> "" Then
                alfields.Add(selFid)
            End If
        Next
        For Each qfid As String In QueryFields
            If Array.IndexOf(SelectedValues, qfid) = -1 And Not Trim(qfid) = "" Then
                alfields.Add(qfid)
                ' The caller's collection is changed here. If the fid is already a key,
                ' NameValueCollection.Add appends to it, giving for example "System.Int32,string";
                ' that matches no case below and falls to "string".
                NVFieldsType.Add(qfid, "string")
            End If
        Next
        For Each column As String In alfields
            qstrings(0) = column
            qstrings(1) = gid
            Dim dr As DataRow = iXmlProvider.SelectSingleRecord("apfield", qstrings)
            If dr Is Nothing Then
                apfield(2) = column
                Dim strfname As String = Trim(GetFieldName(column, tbname))
                apfield(37) = strfname
                apfield(62) = strfname
                apfield(6) = Right("000" & porder.ToString(), 3)
                ' A new query field takes the next porderg, so "020" is followed by "030", and
                ' advances only porderg. A new non-query field advances only porder.
                If Array.IndexOf(QueryFields, column) > -1 Then
                    apfield(17) = "1"
                    apfield(18) = "01"
                    apfield(13) = ""
                    apfield(22) = "1"
                    apfield(63) = Right("000" & porderg.ToString(), 3)
                    porderg += 10
                Else
                    apfield(17) = "0"
                    apfield(22) = "0"
                    apfield(18) = ""
                    apfield(13) = ""
                    porder += 10
                End If
                ' Index 8 is "1" only for a fid in SelectedValues, so a fid that is only a query
                ' field is added with "0".
                If Array.IndexOf(SelectedValues, column) > -1 Then
                    apfield(8) = "1"
                Else
                    apfield(8) = "0"
                End If
                apfield(23) = "0"
                apfield(38) = "1"
                ftype = NVFieldsType(column)
                Select Case ftype
                    Case "System.String", "System.Char", "System.Object", "System.Guid"
                        'stringType
                        apfield(36) = "string"
                    Case "System.Decimal", "System.Double", "System.Single"
                        'numricType
                        apfield(36) = "numeric"
                    Case "System.DateTime"
                        'date time
                        apfield(36) = "date"
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                        apfield(36) = "numeric"
                    Case Else
                        apfield(36) = "string"
                End Select
                ' Report fields always get width tier 1.
                apfield(43) = 1
                ' A failed add does not stop the loop. A ConstraintException also keeps the fid
                ' for the message.
                Try
                    iXmlProvider.AddRecord("apfield", FieldValues(apfield))
                Catch ex As ConstraintException
                    strSelAllFields = strSelAllFields & column & ","
                    ErrorFlag = False
                Catch ex As Exception
                    ErrorFlag = False
                End Try
            Else
                ' Joining QueryFields turns the query on for an existing field, with a new porderg
                ' and allownull "1". Leaving QueryFields turns the query off but keeps its
                ' porderg. A field already in the wanted state is not touched. The changes are
                ' made on the row returned by SelectSingleRecord.
                If Array.IndexOf(QueryFields, column) > -1 Then
                    If dr("isquery") = "0" Then
                        dr("isquery") = "1"
                        dr("codeqr") = "01"
                        dr("IsDisplayqr") = "1"
                        dr("porderg") = Right("000" & porderg.ToString(), 3)
                        porderg += 10
                        dr("allownull") = "1"
                    End If
                Else
                    If dr("isquery") = "1" Then
                        dr("isquery") = "0"
                        dr("codeqr") = "01"
                        dr("IsDisplayqr") = "0"
                    End If
                End If
                ' An existing field dropped from SelectedValues is hidden. Selecting it again sets
                ' isdisplay back to "1".
                If Array.IndexOf(SelectedValues, column) = -1 Then
                    If dr("isdisplay") = "1" Then
                        dr("isdisplay") = "0"
                    End If
                Else
                    dr("isdisplay") = "1"
                End If
            End If
            dr = Nothing
        Next
        alfields = Nothing
        apfield = Nothing
        ' Runs after all adds and updates. Any field of gid that is in neither list is deleted by
        ' its (fid, gid) key. Both catches rethrow, so the first failed delete ends the method
        ' with an exception.
        For Each drField As DataRow In iXmlProvider.SelectRecords("apfield", "gid='" & EscapeFilterValue(gid) & "'")
            Dim fid As String = drField("fid")
            Try
                If Array.IndexOf(QueryFields, fid) = -1 And Array.IndexOf(SelectedValues, fid) = -1 Then
                    qstrings(0) = fid
                    qstrings(1) = gid
                    iXmlProvider.DeleteRecord("apfield", qstrings)
                End If
            Catch ex As ConstraintException
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try
        Next
        If ErrorFlag Then
            Return ""
        Else
            If strSelAllFields = "" Then
                Return iMessage.GetString("Save_Failed")
            Else
                ' The name list loses its trailing comma, so "a,b," becomes "a,b" before
                ' Save_Failed. When only other exceptions occurred, the text is Save_Failed alone.
                Return Left(strSelAllFields, Len(strSelAllFields) - 1) & iMessage.GetString("Save_Failed")
            End If
        End If
    End Function
    ''' <summary>
    ''' The values of a new apfield row, one for each column of the table: a column that the values
    ''' leave unset is "", as the runtime pages (021 Hdb) read every field column as text.
    ''' </summary>
    Private Shared Function FieldValues(ByVal values() As Object) As Object()
        ' The row is sized from the current column count of the apfield table. Array slots past
        ' its last column are dropped, and columns past the array's end get "". For example, a
        ' 64-slot array on a 66-column table leaves the last two columns "".
        Dim row(iXmlProvider.GetDataTable("apfield").Columns.Count - 1) As Object
        For i As Integer = 0 To row.Length - 1
            row(i) = ""
            If i < values.Length AndAlso values(i) IsNot Nothing Then row(i) = values(i)
        Next
        Return row
    End Function
    ''' <summary>
    ''' Doubles each single quote, so it's becomes it''s, letting a value sit inside a quoted
    ''' literal of a filter string.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Looks up a column's caption in the database catalogue, using the query for the current
    ''' database type. It returns the first value of the first row with CR-LF pairs removed. No row
    ''' gives FieldID itself, and so does any exception. On PostgreSQL and in the default branch,
    ''' the query falls back to fid when fname is null.
    ''' </summary>
    Public Shared Function GetFieldName(ByVal FieldID As String, ByVal TableName As String) As String
        Dim strsql As String = ""
        Dim strTemp As String = ""
        Try
            Dim objDBHelperGen As BaseDataProvider
            objDBHelperGen = DbSelector.GetDbClass()
            Dim dr As IDataReader
            ' Quotes are doubled because the table and field names are written straight into the
            ' SQL text.
            Dim safeTable As String = Replace(TableName, "'", "''")
            Dim safeField As String = Replace(FieldID, "'", "''")
            Select Case DbSelector.DataBaseType
                Case DbSelector.DBType.Oracle
                    strsql = "Select nvl(column_name,'') as fid from all_tab_columns"
                    strsql = strsql & " where table_name='" & safeTable & "'  AND column_name='" & safeField & "'"
                Case DbSelector.DBType.MySQL
                    strsql = "Select column_name as fid,concat(case when column_comment='' then column_name else column_comment end,'(',column_name,')') as fname "
                    strsql = strsql & " from information_schema.COLUMNS where table_name='" & safeTable & "' and column_name='" & safeField & "'"
                Case DbSelector.DBType.PgSql
                    ' fn_apcol is queried with a column definition list, which PostgreSQL requires
                    ' when a function returns records. The where clause then filters that output
                    ' by fid.
                    strsql = "Select coalesce(fname,fid)  from fn_apcol('" & safeTable & "')"
                    strsql = strsql & "as (tbid varchar,fid varchar,fname varchar,ftype varchar,flength varchar, "
                    strsql = strsql & "fnull varchar,fkeys varchar,fudtype varchar,iscompute varchar,defaultval varchar,"
                    strsql = strsql & "isidentity varchar,seed int,incremental int,chkrule varchar)"
                    strsql = strsql & " where fid = '" & safeField & "'"
                Case Else
                    strsql = "Select isnull(f.fname,f.fid)  from fn_apcol('" & safeTable & "') f where f.fid = '" & safeField & "'"
            End Select
            dr = objDBHelperGen.GetDataReader(strsql)
            If dr.Read Then
                ' Line breaks are stripped so that a multi-line caption becomes one line: "Unit",
                ' CR-LF, "price" gives "Unitprice".
                strTemp = Replace(dr.GetValue(0), vbCrLf, "")
            Else
                strTemp = Replace(FieldID, vbCrLf, "")
            End If
            dr.Close()
            objDBHelperGen.Dispose()
            GetFieldName = strTemp
        Catch
            ' On any failure the id itself serves as the caption, so callers always get text back.
            GetFieldName = FieldID
        End Try
    End Function
End Class
End Namespace
