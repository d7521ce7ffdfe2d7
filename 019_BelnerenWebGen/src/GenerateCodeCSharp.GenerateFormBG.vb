Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports Belneren.Web
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular

Partial Public Class GenerateCodeCSharp
#Region "屬性區"
    ''' <summary>
    ''' Parent table whose primary key columns form the where clause of the SQL generated at
    ''' {GridSql}.
    ''' </summary>
    Public _headtbname As String '上層母檔資料表
#End Region
#Region "公用function區"
#End Region
#Region "共用"
    ''' <summary>
    ''' 取得程式碼
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GenerateFormBG(ByVal Filename As String) As String
        Dim where_str As String
        Dim ix As Belneren.Web.DataAccess.iXmlProvider
        Dim aRows() As System.Data.DataRow
        ' The path is built by plain concatenation, so _ServerMapPath must end with a separator;
        ' the template is decoded with the system's default ANSI code page.
        Dim fs As New FileStream(_ServerMapPath & "gen\" & Language & "\" & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim streamR As New StreamReader(fs, System.Text.Encoding.Default)
        Dim mystr As String
        Dim sBuilder As New StringBuilder
        Dim dbClass As DataAccess.BaseDataProvider = DataAccess.DbSelector.GetDbClass
        Try
        ' The schema of _tbname supplies the primary key columns used at {GridSql} to build the
        ' hpstr link column.
        Dim myDataTable As System.Data.DataTable = dbClass.GetDataTableSchemaOnly(_tbname)
        ix = New Belneren.Web.DataAccess.iXmlProvider

        ' Every placeholder check runs in turn on the same line, and each replacement appends a
        ' line break before the Append below adds another.
        Do While (streamR.Peek > -1)
            mystr = streamR.ReadLine()
            If InStr(mystr, "{namespace_pid}") Then
                mystr = Replace(mystr, "{namespace_pid}", _pid) & vbNewLine
            End If
            If InStr(mystr, "{DataSchema}") Then
                mystr = Replace(mystr, "{DataSchema}", _gid) & vbNewLine
            End If
            If InStr(mystr, "{ProgID}") Then
                mystr = Replace(mystr, "{ProgID}", _pgid) & vbNewLine
            End If
            If InStr(mystr, "{Directory}") Then
                mystr = Replace(mystr, "{Directory}", _pid) & vbNewLine
            End If
            If InStr(mystr, "{btn_isDisplay}") Then
                ' Only the listed _codept values fill the placeholder; any other code leaves
                ' {btn_isDisplay} in the output unchanged.
                Select Case _codept
                    Case "02", "07", "01"
                        mystr = Replace(mystr, "{btn_isDisplay}", "true") & vbNewLine
                    Case "09", "10", "14", "19", "11", "17"
                        mystr = Replace(mystr, "{btn_isDisplay}", "false") & vbNewLine
                End Select
            End If
            ' The whole template line works as a pattern copied once per hyperlink field in porder
            ' order, with {HyperDataTextField} set to fid and {HyperHeaderText} to fname; with no
            ' hyperlink fields the line becomes empty before the bound columns are added.
            If InStr(mystr, "{HyperDataTextField}") Then
                Dim StrBuf As String = ""
                Dim StrBuf2 As String = ""
                aRows = ix.SelectRecords("apfield", "gid='" & _gid & "' and ishplink='1'", "porder asc")
                For Each mRow As DataRow In aRows
                    StrBuf = Replace(mystr, "{HyperDataTextField}", mRow("fid"))
                    StrBuf = Replace(StrBuf, "{HyperHeaderText}", mRow("fname")) & vbNewLine
                    StrBuf2 = StrBuf2 & StrBuf & vbNewLine
                Next
                mystr = StrBuf2
                Dim StrBufBok As String = ""
                aRows = ix.SelectRecords("apfield", "gid='" & _gid & "' and ishplink<>'1' and isDisplay='1'", "porder asc")
                For Each mRow As DataRow In aRows
                    ' A field joined from another table binds to the column named table_field, for
                    ' example "dept_name" for ExTbName "dept" and datatextl "name".
                    If mRow("ExTbName") = "" Or mRow("datatextl") = "" Then
                        StrBufBok += "<asp:BoundColumn DataField=""" + mRow("fid") + """ HeaderText=""" + mRow("fname") + """><ItemStyle Wrap=""False""></ItemStyle></asp:BoundColumn>" + vbNewLine

                    Else
                        Dim ETable As String = mRow("ExTbName")
                        StrBufBok += "<asp:BoundColumn DataField=""" + ETable + "_" + mRow("datatextl") + """ HeaderText=""" + mRow("fname") + """><ItemStyle Wrap=""False""></ItemStyle></asp:BoundColumn>" + vbNewLine
                    End If
                Next
                mystr = mystr & StrBufBok
            End If

            'SQL帶值
            If InStr(mystr, "{GridSql}") Then
                Dim MainTable As String = _tbname '主檔
                '定義第一行Select
                Dim Sql_Sel1 As String = " select " & MainTable & ".*  "
                'Hypertext 定義選出的欄位
                aRows = ix.SelectRecords("apfield", "gid='" & _gid & "' and isDisplay='1' and extbname<>''", "porder asc")
                For Each mRow As DataRow In aRows
                    Dim Extbname As String
                    ' An aliased table name keeps only the alias, so ExTbName "dept as d" with
                    ' datatextl "name" adds ",d.name as  d_name" to the select list.
                    If InStr(mRow("ExTbName"), " as ") Then
                        Extbname = Split(mRow("ExTbName"), " as ")(1)
                    Else
                        Extbname = mRow("ExTbName")
                    End If
                    If mRow("datatextl") <> "" And Not Extbname = "" Then
                        Sql_Sel1 += ("," & Extbname & ".") & mRow("datatextl") & " as  " & (Extbname & "_") & mRow("datatextl")
                        Dim spToken() As String
                        '--SQL法--條件抓現時使用者帳號處理()
                        spToken = Split(mRow("JoinConditions"), "@@")
                        For Each myToken As String In spToken
                            If (InStr(myToken, "#s")) Then
                                where_str &= _userid
                            Else
                                where_str = where_str & " " & myToken
                            End If
                        Next
                    End If
                Next
                '定義第二行的Select
                '找出Primary Key
                Dim Sql_Sel2 As String = ""
                Dim AllKeyStr As String = ""     '维一key字串
                '--SQL法--A.先找所有主键串至 AllKeyStr='id','id1'... 用以查询
                For Each mColumn As DataColumn In myDataTable.PrimaryKey
                    If AllKeyStr = "" Then
                        AllKeyStr += "'" & mColumn.ColumnName & "'"
                    Else
                        AllKeyStr += ",'" & mColumn.ColumnName & "'"
                    End If
                Next
                If (AllKeyStr <> "") Then
                    '--SQL法--B.
                    Dim spLogicStr As String = "+"
                    ' String concatenation in the generated SQL uses "+" by default and "||" for
                    ' Oracle and PostgreSQL.
                    Select Case DbSelector.DataBaseType
                        Case DbSelector.DBType.Oracle, DbSelector.DBType.PgSql
                            spLogicStr = "||"
                    End Select

                    aRows = ix.SelectRecords("apfield", "gid='" & _gid & "' and fid in (" & AllKeyStr & ")", "porder asc")
                    For Each mRow As DataRow In aRows
                        If mRow("FieldType") = "string" Or mRow("FieldType") = "date" Then
                            ' Each key adds a "&name=value" pair; non-string, non-date values are
                            ' cast to varchar so they can be concatenated.
                            Sql_Sel2 += spLogicStr & "'&" & mRow("Fid") & "=" & "'" & spLogicStr & MainTable & "." & mRow("Fid")
                        Else
                            Sql_Sel2 += spLogicStr & "'&" & mRow("Fid") & "=" & "'" & spLogicStr & " cast(" & MainTable & "." & mRow("Fid") & " as varchar)"
                        End If
                    Next
                    ' With "+" and keys id (int) and code (string) on table ord, "+'&id='+
                    ' cast(ord.id as varchar)+'&code='+ord.code" drops its first three characters
                    ' and becomes ",'id='+ cast(ord.id as varchar)+'&code='+ord.code as hpstr ".
                    If Sql_Sel2 <> "" Then Sql_Sel2 = "," & "'" & Sql_Sel2.Substring(3, Sql_Sel2.Length - 3) & " as hpstr "
                End If

                ' A separate provider reads the parent table schema and is disconnected right
                ' after its keys are collected.
                Dim dbClassh As DataAccess.BaseDataProvider = DataAccess.DbSelector.GetDbClass
                Dim myDataTableH As System.Data.DataTable = dbClassh.GetDataTableSchemaOnly(_headtbname)
                '找出Primary Key
                Dim HiddenStr As String = ""      '储存key分割字串
                ' Each parent key becomes generated C# text comparing the column with the
                ' same-named query-string value, single quotes doubled, and the keys are joined
                ' with " and ".
                For Each mColumn As DataColumn In myDataTableH.PrimaryKey
                    If HiddenStr <> "" Then
                        HiddenStr &= " and "
                    End If
                    '--SQL法--B.D-2.4
                    HiddenStr &= mColumn.ColumnName & "='""+ ("""" + Request.QueryString[""" & mColumn.ColumnName & """]).Replace(""'"", ""''"") + """ & "'"
                Next
                dbClassh.Disconnect()
                myDataTableH.Dispose()

                ' The generated code assigns SqlStr in order: select list, hpstr column, from
                ' clause, accumulated join text, then the where clause on the parent keys.
                Dim ForStr As String = ""
                ForStr &= "    SqlStr =""" & Sql_Sel1 & """;" & vbNewLine
                ForStr &= "    SqlStr+=""" & Sql_Sel2 & """;" & vbNewLine
                ForStr &= "    SqlStr+="" from " & MainTable & """;" & vbNewLine
                ForStr &= "    SqlStr+=""" & where_str & """;" & vbNewLine
                ForStr &= "    SqlStr+="" where " & HiddenStr & """;"
                mystr = Replace(mystr, "{GridSql}", ForStr) & vbNewLine
            End If
            sBuilder.Append(mystr & vbNewLine)
        Loop
        aRows = Nothing
        myDataTable = Nothing
        streamR = Nothing
        Finally
            ' The template file is closed and the main provider disconnected even when reading or
            ' a lookup throws.
            fs.Close()
            dbClass.Disconnect()
        End Try
        Return sBuilder.ToString
    End Function
#End Region

End Class
