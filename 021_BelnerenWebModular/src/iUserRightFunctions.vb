Imports System.IO.Directory
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Functions

''' <summary>
''' Builds a string of '0'/'1' flags saying which buttons or grid actions a user may use on a
''' program, with one flag layout for each control kind named by btntype. Each case starts from a
''' fixed baseline and merges it through do_Or with the user's flags read from apuserright for the
''' user id and program id. It then narrows the result with do_And, first against the caller's mask
''' in _btndis and then against the module flags of the apmodelg record fetched through
''' iXmlProvider. The user id "superuser" skips the database read and starts from all ones, but its
''' string still goes through the do_And steps. Two case blocks hold the same btntype values and
''' layouts: the SQL Server one uses ISNULL and falls back to the baseline when the read fails, and
''' the other uses NVL and falls back to all ones.
''' </summary>
Public Class iUserRightFunctions
    ''' <summary>
    ''' btntype picks the layout, and a value matched by no case leaves the return value as Nothing
    ''' because nothing assigns SetUserRight. Userid and ProgID key the apuserright query.
    ''' DataSchema keys the apmodelg lookup except in btnbatch and btnhandler, which use ProgID.
    ''' _btndis is passed ByVal: the handle and grid cases overwrite it with module flags, so the
    ''' caller's value has no effect there.
    ''' </summary>
    Public Function SetUserRight(ByVal btntype As String, ByVal Userid As String, ByVal ProgID As String, ByVal _btndis As String, ByVal DataSchema As String) As String
        ' uf supplies do_Or and do_And, which every case uses to merge and narrow the flag
        ' strings.
        Dim uf As New Belneren.Web.Functions.iStringFunctions
        ' i is used only as the loop counter in the btnbg, bodygrid and headgrid reads.
        Dim i As Integer
        Dim _rightstr As String
        ' DataBaseType decides which Select block runs. Both blocks build the same string lengths
        ' for each btntype, so callers receive strings of the same shape whichever database is
        ' used.
        If DbSelector.DataBaseType = DbSelector.DBType.SqlServer Then
            Select Case btntype
                ' btnbatch has two positions: update, then query.
                Case "btnbatch"
                    '按鈕化
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        ' superuser skips apuserright but is still narrowed below by the caller
                        ' mask and the module flags.
                        _rightstr = "11"
                    Else
                        Try
                            ' Set before the query so the do_Or merge has a baseline of matching
                            ' length. This is also the value kept if anything in the Try fails.
                            _rightstr = "00"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            ' ISNULL turns a null column into '0', so every position gets a
                            ' character even when the right was never set.
                            sqlstr = "select isnull(updcheck,'0'),isnull(qrycheck,'0')"
                            ' Single quotes in Userid and ProgID are doubled so each value stays
                            ' inside its SQL string literal.
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            ' Only the first matching row is read. Any further rows for the same
                            ' user and program are ignored.
                            If dr.Read Then
                                ' The VB & operator turns each value into text, so updcheck "1"
                                ' and qrycheck "0" give "10".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1)
                            Else
                                ' With no rights row the user contributes nothing, and the merge
                                ' leaves just the baseline.
                                _tmpstr = "00"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' Any exception from the provider, the query or the reader ends here,
                            ' and the result becomes the all-zero baseline.
                            _rightstr = "00"
                        End Try
                    End If

                    ''按鈕可使用化======================================================
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    ' This case looks up the module by ProgID, while most other cases use
                    ' DataSchema.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", ProgID)
                    If Not _dr1 Is Nothing Then
                        ' Built in the same update-then-query order as the user flags, so the
                        ' positions line up for do_And.
                        _isupd = _dr1.Item("isupd") + _dr1.Item("isquery")
                    Else
                        ' With no module record the mask is all zeros, which is applied to
                        ' superuser as well.
                        _isupd = "00"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    ' The function returns only after the caller mask and the module mask have
                    ' both been applied.
                    SetUserRight = _rightstr

                ' btnbf has five positions: insert, update, a fixed third position, delete, and a
                ' fixed fifth position.
                Case "btnbf"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查複列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' The third position is on in the baseline, so it stays on even when
                            ' no rights row exists or the read fails.
                            _rightstr = "00100"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(updcheck,'0'),isnull(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' With inscheck "1", updcheck "0" and delcheck "1", the string is
                                ' "10111". Positions three and five are fixed at '1'.
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & "1" & dr.GetValue(2) & "1"
                            Else
                                ' A missing row yields zeros in every position, including the
                                ' fixed ones, so only the baseline "00100" carries through the
                                ' merge.
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' On failure the baseline comes back, with only the third position on.
                            _rightstr = "00100"
                        End Try
                    End If

                    ' The caller mask must have five characters to match this layout.
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    ' Here the module key is DataSchema rather than the program id.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Built in the same order as the user flags: isadd, isupd, a fixed '1',
                        ' isdel, then isswitch. So the fifth position, fixed at '1' on the user
                        ' side, is controlled only by isswitch.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isupd") + "1" + _dr1.Item("isdel") + _dr1.Item("isswitch")

                    Else
                        ' A missing module record still keeps the third position on.
                        _isupd = "00100"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' btnbg has five positions: insert, edit, a fixed third position, delete, and
                ' report.
                Case "btnbg"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' Baseline with only the fixed third position on.
                            _rightstr = "00100"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            ' Four columns are read, one more than btnbf, to supply the report
                            ' position.
                            sqlstr = "select isnull(inscheck,'0'),isnull(updcheck,'0'),isnull(delcheck,'0'),isnull(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Each pass builds the same string and i is not used inside, so
                                ' the loop leaves what one assignment would. Values
                                ' "1","1","0","1" give "11101".
                                For i = 0 To 3
                                    _tmpstr = dr(0) & dr(1) & "1" & dr(2) & dr(3)
                                Next
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            ' This case ends the provider with Disconnect rather than Dispose.
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            _rightstr = "00100"
                        End Try
                    End If

                    ' Optional caller mask, five characters for this layout.
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    ' The module record is keyed by DataSchema.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Uses isedit for the second position, where btnbf uses isupd, and isrpt
                        ' for the last.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isedit") + "1" + _dr1.Item("isdel") + _dr1.Item("isrpt")
                    Else
                        _isupd = "00100"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    ' Returns the five-character string after both masks.
                    SetUserRight = _rightstr

                ' btnf has six positions: insert, update, delete, then three more that the row
                ' string fixes at '1'.
                Case "btnf"
                    ' superuser starts with all six positions on.
                    If Userid = "superuser" Then
                        _rightstr = "111111"
                    Else
                        Try
                            ' The provider is created before the baseline is set here, but the
                            ' catch below assigns the baseline anyway, so the result is the same
                            ' if creation fails.
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            ' Baseline with only the last two positions on.
                            _rightstr = "000011"
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(updcheck,'0'),isnull(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "1","0","0" give "100111". The fourth to sixth positions
                                ' are fixed at '1' in the row string.
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "111"
                            Else
                                ' No row still gives "111" in the last three positions, unlike
                                ' most cases, where a missing row is all zeros.
                                _tmpstr = "000111"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' A failed read falls back to the baseline, with only the last two
                            ' positions on.
                            _rightstr = "000011"
                        End Try
                    End If

                    ' Optional caller mask of six characters.
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' The fourth position comes from isswitch, and the last two are fixed at
                        ' '1'.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1" + "1"
                    Else
                        ' A missing module record keeps only the last two positions.
                        _isupd = "000011"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' btng has seven positions: query, insert, delete, edit, a fixed fifth position,
                ' report, and a fixed seventh position.
                Case "btng"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 查增刪改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "1111111"
                    Else
                        Try
                            ' Baseline with only the fixed fifth and seventh positions on.
                            _rightstr = "0000101"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            ' The column order differs from the other cases: query comes first and
                            ' update comes fourth, matching the btng layout.
                            sqlstr = "select isnull(qrycheck,'0'),isnull(inscheck,'0'),isnull(delcheck,'0'),isnull(updcheck,'0'),isnull(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' GetString reads each column as a string. Values
                                ' "1","0","0","1","1" give "1001111".
                                _tmpstr = dr.GetString(0) & dr.GetString(1) & dr.GetString(2) & dr.GetString(3) & "1" & dr.GetString(4) & "1"
                            Else
                                ' No rights row means all seven positions are zero in the row
                                ' string.
                                _tmpstr = "0000000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' A failed read keeps the two fixed positions on.
                            _rightstr = "0000101"
                        End Try
                    End If

                    ' Optional caller mask of seven characters.
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module flags in the same seven-position order, with isedit in the edit
                        ' position.
                        _isupd = _dr1.Item("isquery") + _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + "1" + _dr1.Item("isrpt") + "1"
                    Else
                        ' A missing module record keeps only the fifth and seventh positions.
                        _isupd = "0000101"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' btnhandleb has five positions: insert, update, delete, and two more supplied as
                ' '1' by the row string.
                Case "btnhandleb"
                    ''按鈕化
                    ''前段boject
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' Baseline with only the last position on.
                            _rightstr = "00001"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(updcheck,'0'),isnull(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' A found row adds "11", so values "0","1","0" give "01011".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "11"
                            Else
                                ' With no row the fourth position gets no '1' from the user side,
                                ' and only the baseline's last position remains.
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            ' This case ends the provider with Disconnect.
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            ' On failure only the last position stays on.
                            _rightstr = "00001"
                        End Try
                    End If

                    ''模組中改單頭是否可修改,後段add,upd,del
                    Dim _dr1 As DataRow
                    ' The module flags replace _btndis, so any mask the caller passed is discarded
                    ' in this case.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Insert, update and delete come from the module, the fourth position from
                        ' isswitch, and the last is fixed at '1'.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1"
                    Else
                        ' A missing module record leaves only the last position available.
                        _btndis = "00001"
                    End If

                    ''按鈕可使用化======================================================
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    ' Returns the five-character string.
                    SetUserRight = _rightstr

                ' btnhandleh is the six-position form of btnhandleb: insert, update, delete, then
                ' three positions set to '1' by the row string.
                Case "btnhandleh"
                    ''按鈕化
                    ''前段boject
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "111111"
                    Else
                        Try
                            ' Baseline with the last two positions on.
                            _rightstr = "000011"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            ' Not initialized, but both branches of the If below assign it before
                            ' use.
                            Dim _tmpstr As String
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(updcheck,'0'),isnull(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "1","1","0" give "110111".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "111"
                            Else
                                ' Unlike btnhandleb, a missing row still yields '1' in the last
                                ' three positions.
                                _tmpstr = "000111"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' A failed read keeps only the last two positions.
                            _rightstr = "000011"
                        End Try
                    End If

                    ''模組中改單頭是否可修改,後段add,upd,del
                    Dim _dr1 As DataRow
                    ' The module record keyed by DataSchema supplies the mask, and the caller's
                    ' _btndis is overwritten.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' The fourth position comes from isswitch, and the last two are fixed at
                        ' '1'.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1" + "1"
                    Else
                        ' Without a module record only the last two positions survive.
                        _btndis = "000011"
                    End If

                    ''按鈕可使用化======================================================
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    ' Returns six characters.
                    SetUserRight = _rightstr

                ' btnhandler has four positions: query, report, update, and a fixed last position.
                Case "btnhandler"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "1111"
                    Else
                        Try
                            ' Baseline with only the last position on.
                            _rightstr = "0001"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            ' The columns are read in query, report, update order to fit this
                            ' layout.
                            sqlstr = "select isnull(qrycheck,'0'),isnull(rptcheck,'0'),isnull(updcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "1","0","1" give "1011".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "1"
                            Else
                                _tmpstr = "0000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' On failure only the last position stays on.
                            _rightstr = "0001"
                        End Try
                    End If

                    ' Keyed by ProgID, as in btnbatch, and the result replaces the caller's mask.
                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", ProgID)
                    If Not _dr1 Is Nothing Then
                        ' The third position takes isexcel here, while the user side puts updcheck
                        ' in that position.
                        _btndis = _dr1.Item("isquery") + _dr1.Item("isrpt") + _dr1.Item("isexcel") + "1"
                    Else
                        ' Without a module record only the fixed last position remains.
                        _btndis = "0001"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' bodygrid has four positions: insert, delete, update, and report. None of them is
                ' fixed.
                Case "bodygrid"
                    If Userid = "superuser" Then
                        _rightstr = "1111"
                    Else
                        Try
                            ' The all-zero baseline means a failed read or a missing row grants
                            ' nothing.
                            _rightstr = "0000"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(delcheck,'0'),isnull(updcheck,'0'),isnull(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' _tmpstr starts empty and gains one character per column, so
                                ' "1","0","1","1" builds "1011".
                                For i = 0 To 3
                                    _tmpstr += dr.GetValue(i)
                                Next
                            Else
                                ' No row gives four zeros.
                                _tmpstr = "0000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            _rightstr = "0000"
                        End Try
                    End If

                    ' The module record keyed by DataSchema replaces the caller's mask.
                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module flags in the same insert, delete, edit, report order.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + _dr1.Item("isrpt")
                    Else
                        ' A missing module record clears every position.
                        _btndis = "0000"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' headgrid has five positions: insert, delete, update, query, and report.
                Case "headgrid"
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' All-zero baseline, with no fixed positions.
                            _rightstr = "00000"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select isnull(inscheck,'0'),isnull(delcheck,'0'),isnull(updcheck,'0'),isnull(qrycheck,'0'),isnull(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Appends the five columns in query order, for example "11010".
                                For i = 0 To 4
                                    _tmpstr += dr.GetValue(i)
                                Next
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            ' This case ends the provider with Disconnect.
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            ' On failure every position is off.
                            _rightstr = "00000"
                        End Try
                    End If

                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module order matches the user flags, with isedit in the update position.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + _dr1.Item("isquery") + _dr1.Item("isrpt")
                    Else
                        ' A missing module record clears all five positions.
                        _btndis = "00000"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    ' Returns the five-character string.
                    SetUserRight = _rightstr

            End Select
        Else
            ' This block is used when the database type is not SQL Server. The layouts match the
            ' block above, but the queries use NVL and the catch handlers set every position on.
            Select Case btntype
                ' Two positions: update, then query.
                Case "btnbatch"
                    '按鈕化
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        ' superuser still passes through both masks below.
                        _rightstr = "11"
                    Else
                        Try
                            _rightstr = "00"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            ' NVL plays the role of ISNULL here, mapping nulls to '0'.
                            sqlstr = "select NVL(updcheck,'0'),NVL(qrycheck,'0')"
                            ' Quotes in the ids are doubled so the values stay inside the SQL
                            ' string literals.
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "1","1" give "11".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1)
                            Else
                                _tmpstr = "00"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' Here a failed read returns "11" rather than the baseline, so only
                            ' the masks below can turn positions off.
                            _rightstr = "11"
                        End Try
                    End If

                    ''按鈕可使用化======================================================
                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    ' Keyed by ProgID, as in the SQL Server btnbatch case.
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", ProgID)
                    If Not _dr1 Is Nothing Then
                        ' Update then query, matching the user flags.
                        _isupd = _dr1.Item("isupd") + _dr1.Item("isquery")
                    Else
                        ' A missing module record yields "00".
                        _isupd = "00"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' Insert, update, fixed third, delete, fixed fifth.
                Case "btnbf"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查複列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' Baseline with the third position on.
                            _rightstr = "00100"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(updcheck,'0'),NVL(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "0","1","1" give "01111".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & "1" & dr.GetValue(2) & "1"
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' On failure all five positions start on.
                            _rightstr = "11111"
                        End Try
                    End If

                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' The fifth position comes from isswitch.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isupd") + "1" + _dr1.Item("isdel") + _dr1.Item("isswitch")

                    Else
                        ' A missing module record keeps only the third position.
                        _isupd = "00100"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' Insert, edit, fixed third, delete, report.
                Case "btnbg"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            _rightstr = "00100"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(updcheck,'0'),NVL(delcheck,'0'),NVL(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' As in the SQL Server block, every pass assigns the same string.
                                For i = 0 To 3
                                    _tmpstr = dr(0) & dr(1) & "1" & dr(2) & dr(3)
                                Next
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            ' Disconnect ends the provider in this case.
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            ' A failed read sets all five positions on.
                            _rightstr = "11111"
                        End Try
                    End If

                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' isedit and isrpt fill the second and fifth positions.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isedit") + "1" + _dr1.Item("isdel") + _dr1.Item("isrpt")
                    Else
                        _isupd = "00100"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' Six positions: insert, update, delete, then three fixed at '1' by the row
                ' string.
                Case "btnf"
                    If Userid = "superuser" Then
                        _rightstr = "111111"
                    Else
                        Try
                            ' Provider created before the baseline, as in the SQL Server btnf
                            ' case.
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            _rightstr = "000011"
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(updcheck,'0'),NVL(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "0","0","1" give "001111".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "111"
                            Else
                                ' A missing row still fills the last three positions with '1'.
                                _tmpstr = "000111"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' On failure all six positions start on.
                            _rightstr = "111111"
                        End Try
                    End If

                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' isswitch fills the fourth position, and the last two are fixed.
                        _isupd = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1" + "1"
                    Else
                        _isupd = "000011"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' Seven positions: query, insert, delete, edit, fixed, report, fixed.
                Case "btng"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 查增刪改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "1111111"
                    Else
                        Try
                            ' Baseline with the fifth and seventh positions on.
                            _rightstr = "0000101"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(qrycheck,'0'),NVL(inscheck,'0'),NVL(delcheck,'0'),NVL(updcheck,'0'),NVL(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' GetString per column. Values "1","1","1","1","0" give "1111101".
                                _tmpstr = dr.GetString(0) & dr.GetString(1) & dr.GetString(2) & dr.GetString(3) & "1" & dr.GetString(4) & "1"
                            Else
                                _tmpstr = "0000000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' A failed read sets all seven positions on.
                            _rightstr = "1111111"
                        End Try
                    End If

                    If Not _btndis = "" Then
                        _rightstr = uf.do_And(_rightstr, _btndis)
                    End If

                    ''模組中改單頭是否可修改
                    Dim _dr1 As DataRow
                    Dim _isupd As String
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module flags in the same seven-position order.
                        _isupd = _dr1.Item("isquery") + _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + "1" + _dr1.Item("isrpt") + "1"
                    Else
                        ' A missing module record keeps only the two fixed positions.
                        _isupd = "0000101"
                    End If
                    _rightstr = uf.do_And(_rightstr, _isupd)

                    SetUserRight = _rightstr

                ' Insert, update, delete, and two positions filled by the row string.
                Case "btnhandleb"
                    ''按鈕化
                    ''前段boject
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' Baseline with only the last position on.
                            _rightstr = "00001"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(updcheck,'0'),NVL(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' A found row adds "11" after the three rights.
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "11"
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            ' On failure all five positions start on.
                            _rightstr = "11111"
                        End Try
                    End If

                    ' The module flags replace the caller's _btndis in this case.
                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    ''模組中改單頭是否可修改,後段add,upd,del
                    If Not _dr1 Is Nothing Then
                        ' isswitch fills the fourth position, and the last is fixed at '1'.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1"
                    Else
                        ' A missing module record leaves only the last position.
                        _btndis = "00001"
                    End If

                    ''按鈕可使用化======================================================
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' Six-position handle layout; the row string fills the last three.
                Case "btnhandleh"
                    ''按鈕化
                    ''前段boject
                    ''=========================================================================
                    ''=== 增刪查按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "111111"
                    Else
                        Try
                            ' Baseline with the last two positions on.
                            _rightstr = "000011"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(updcheck,'0'),NVL(delcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "1","0","1" give "101111".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "111"
                            Else
                                _tmpstr = "000111"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)

                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' On failure all six positions start on.
                            _rightstr = "111111"
                        End Try
                    End If

                    ''模組中改單頭是否可修改,後段add,upd,del
                    Dim _dr1 As DataRow
                    _dr1 = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' The caller mask is replaced, with the fourth position from isswitch and
                        ' the last two fixed.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isupd") + _dr1.Item("isdel") + _dr1.Item("isswitch") + "1" + "1"
                    Else
                        ' Without a module record only the last two positions remain.
                        _btndis = "000011"
                    End If

                    ''按鈕可使用化======================================================
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' Four positions: query, report, update, fixed.
                Case "btnhandler"
                    ''按鈕化
                    ''=========================================================================
                    ''=== 增刪查改列印按鈕化
                    If Userid = "superuser" Then
                        _rightstr = "1111"
                    Else
                        Try
                            ' Baseline with only the last position on.
                            _rightstr = "0001"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(qrycheck,'0'),NVL(rptcheck,'0'),NVL(updcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Values "0","1","1" give "0111".
                                _tmpstr = dr.GetValue(0) & dr.GetValue(1) & dr.GetValue(2) & "1"
                            Else
                                _tmpstr = "0000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' A failed read sets all four positions on.
                            _rightstr = "1111"
                        End Try
                    End If

                    ' Keyed by ProgID, and the result replaces the caller's mask.
                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", ProgID)
                    If Not _dr1 Is Nothing Then
                        ' isexcel fills the third position.
                        _btndis = _dr1.Item("isquery") + _dr1.Item("isrpt") + _dr1.Item("isexcel") + "1"
                    Else
                        _btndis = "0001"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' Four positions: insert, delete, update, report.
                Case "bodygrid"
                    If Userid = "superuser" Then
                        _rightstr = "1111"
                    Else
                        Try
                            ' All-zero baseline.
                            _rightstr = "0000"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(delcheck,'0'),NVL(updcheck,'0'),NVL(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Builds the string one column at a time from an empty start.
                                For i = 0 To 3
                                    _tmpstr += dr.GetValue(i)
                                Next
                            Else
                                _tmpstr = "0000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            _MdbClass.Dispose()
                        Catch ex As Exception
                            ' Unlike the SQL Server block, a failed read here sets all four
                            ' positions on.
                            _rightstr = "1111"
                        End Try
                    End If

                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module flags in insert, delete, edit, report order.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + _dr1.Item("isrpt")
                    Else
                        ' A missing module record clears everything.
                        _btndis = "0000"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

                ' Five positions: insert, delete, update, query, report.
                Case "headgrid"
                    If Userid = "superuser" Then
                        _rightstr = "11111"
                    Else
                        Try
                            ' All-zero baseline.
                            _rightstr = "00000"
                            Dim _MdbClass As BaseDataProvider = DbSelector.GetDbClass
                            Dim _tmpstr As String = ""
                            Dim sqlstr As String
                            Dim dr As IDataReader
                            sqlstr = "select NVL(inscheck,'0'),NVL(delcheck,'0'),NVL(updcheck,'0'),NVL(qrycheck,'0'),NVL(rptcheck,'0')"
                            sqlstr &= " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgID, "'", "''") & "'"
                            dr = _MdbClass.GetDataReader(sqlstr)
                            If dr.Read Then
                                ' Appends five columns in query order.
                                For i = 0 To 4
                                    _tmpstr += dr.GetValue(i)
                                Next
                            Else
                                _tmpstr = "00000"
                            End If
                            _rightstr = uf.do_Or(_rightstr, _tmpstr)
                            dr.Close()
                            ' Disconnect ends the provider in this case.
                            _MdbClass.Disconnect()
                        Catch ex As Exception
                            ' A failed read sets all five positions on, and only the module mask
                            ' below can remove them.
                            _rightstr = "11111"
                        End Try
                    End If

                    Dim _dr1 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", DataSchema)
                    If Not _dr1 Is Nothing Then
                        ' Module order matches the user flags.
                        _btndis = _dr1.Item("isadd") + _dr1.Item("isdel") + _dr1.Item("isedit") + _dr1.Item("isquery") + _dr1.Item("isrpt")
                    Else
                        ' A missing module record clears all positions.
                        _btndis = "00000"
                    End If
                    _rightstr = uf.do_And(_rightstr, _btndis)

                    SetUserRight = _rightstr

            End Select

        End If
    End Function
End Class
