' Saves, changes, deletes and reads single rows of a database table through page controls that
' have the same names as the table's columns, with the table name looked up from _GID. Each method
' gets a helper from DbSelector.GetDbClass, reads the table's schema only (columns, primary key,
' auto-increment and read-only flags) and takes a command from the same helper. It then walks the
' columns, finds each column's control with FindControl, and builds a parameterized SQL statement
' whose @name placeholders match the parameters it adds. After the statement runs, the command and
' the helper are disposed in a Finally block. Key controls are made read-only after an insert or
' update, and the query refills controls from the row it finds.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports Belneren.Web.UI.WebControls
Imports Belneren.web
Imports Belneren.Web.Data
Imports System.Collections.Specialized
Imports Belneren.Web.Message

' modified as sql method @@identity

Partial Public Class SqlDB
	Inherits ModularDB

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Wraps the value's text in single quotes and doubles any quote inside it, so it can be
	''' embedded as a T-SQL string literal; for example O'Neil becomes 'O''Neil'. It is used only
	''' for non-numeric key values in the WHERE text that db_Insert returns.
	''' </summary>
	Private Shared Function ToSqlLiteral(ByVal value As Object) As String
		Return "'" & value.ToString().Replace("'", "''") & "'"
	End Function

	''' <summary>
	''' Inserts one row from the controls in a Table and returns a WHERE clause with literal values
	''' for that row. The clause is built from key columns that had values, plus the new identity
	''' when the table has an auto-increment column.
	''' </summary>
	Public Overrides Function db_Insert(ByVal FieldValues As Table, ByVal _GID As String) As String

		Dim strOK_TABLE_NAME As String			'表名
		Dim strOK_FIELD_NAME As String			'字段名
		Dim strOK_FIELD_VALUE As Object			'字段值
		Dim blnOK_READ_ONLY As Boolean			'是否只读
		Dim blnOK_AUTO_INCREMENT As Boolean		'是否自动增长
		Dim blnOK_PRIMARY_KEY As Boolean		'是否主键
		Dim strOK_DATA_TYPE As String			'字段数据类型
		Dim strOK_AUTO_INCREMENT_NAME As String	'自动增长字段名
		Dim strOK_KEY_FIELDSNAME As String	'主键值
		Dim strOK_FIELD_LIST As String				'字段列表
		Dim strOK_PARAMETER_LIST As String			'参数列表


		Dim dtcolumnSchema As DataColumn
		Dim dtcolumn As DataColumn
		Dim OK_dtcolumnSchema As DataColumn

		' The caller gets this text back; unlike the statements run here, it holds values inline
		' rather than parameters.
		Dim OK_WhereString As String				'WHERE子句

		Dim DtOK_Table As DataTable
		Dim Idb As System.Data.IDbCommand
		Dim ParaIns As SqlParameter
		Dim OK_fldvalue As Object
		Dim iocField As Belneren.Web.UI.WebControls.iWebControl
		Dim strInsTableName As String					'insert语句的表名
		Dim strInsFieldList As String					'insert语句的字段列表
		Dim strInsParaList As String					'insert语句的参数列表
		Dim strOK_SQL_INSERT As String					'insert语句


		' The command comes from the same helper, so the helper must stay alive until the command
		' has run and must be disposed only after it.
		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strInsTableName = Belneren.Web.Modular.ModularService.GetTableName(_GID)
		DtOK_Table = dbClass.GetDataTableSchemaOnly(strInsTableName)
		Idb = dbClass.GetCommand()

		' Maps the name of each key column to its control; the map is handed to SetReadOnly only
		' after the insert succeeds.
		Dim hashtable_PK_Column As New Hashtable


		' A schema column takes part only when FieldValues holds a control with exactly the
		' column's name; other columns are ignored.
		For Each OK_dtcolumnSchema In DtOK_Table.Columns

			strOK_FIELD_NAME = OK_dtcolumnSchema.ColumnName
			blnOK_PRIMARY_KEY = False	'Initialize  Check if is primary key
			blnOK_READ_ONLY = OK_dtcolumnSchema.ReadOnly
			' Membership in the primary key is tested by name, so with a composite key several
			' columns are flagged, one per pass of the outer loop.
			For Each OK_dtcolumn As DataColumn In DtOK_Table.PrimaryKey
				If strOK_FIELD_NAME = OK_dtcolumn.ColumnName Then
					blnOK_PRIMARY_KEY = True
					Exit For
				End If
			Next
			iocField = FieldValues.FindControl(strOK_FIELD_NAME)
			' A key column with no control stops the insert before any SQL runs, and the schema
			' and helper are released first.
			If blnOK_PRIMARY_KEY And iocField Is Nothing Then
				DtOK_Table.Dispose()
				dbClass.Dispose()
				Throw New Exception(strOK_FIELD_NAME & " is primary key ,but can't be found in page.Please check  whether " & strOK_FIELD_NAME & " is added at page.")

			End If
			If Not iocField Is Nothing Then  '在ioc中找到了 表中所有的字段，需要判断是否是主键。是，将主键放到hashtable中

				If blnOK_PRIMARY_KEY Then
					' Key controls are recorded even when their value is empty or they
					' auto-increment, so all of them are locked after a successful insert.
					hashtable_PK_Column.Item(strOK_FIELD_NAME) = iocField
				End If

				blnOK_AUTO_INCREMENT = OK_dtcolumnSchema.AutoIncrement
				' If several columns auto-increment, the last one in schema order is kept, and any
				' non-empty name switches execution to the identity-returning path below.
				If blnOK_AUTO_INCREMENT = True Then		'自动增长的字段，记录字段名，不插入
					strOK_AUTO_INCREMENT_NAME = strOK_FIELD_NAME
				End If
				' Only writable, non-identity columns whose control has text become insert
				' columns; the rest are left out of the statement, so the database fills them with
				' its default or NULL.
				If Not blnOK_AUTO_INCREMENT = True And Not blnOK_READ_ONLY = True And Not iocField.iValue = "" Then
					'不是自动增长字段並不是只读的並且有值
					OK_fldvalue = iocField.iValue
					'根据字段的类型对字段值进行转换
					strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
					' Non-numeric text makes these conversions throw FormatException before
					' any SQL runs, and the command and connection are released first.
					' "12.50" on a Decimal or Double column becomes 12.50.
					Try
					' Only numeric column types are converted; any other type, such as a date or
					' text, is passed as the control's raw text.
					Select Case strOK_DATA_TYPE
						Case "System.Decimal", "System.Single", "System.Double"
							If OK_fldvalue = "" Then
								OK_fldvalue = Convert.ToInt32(0)
							Else
								OK_fldvalue = Convert.ToDecimal(OK_fldvalue)
							End If

						Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
							If OK_fldvalue = "" Then
								OK_fldvalue = Convert.ToInt32(0)
							Else
								' Every integer column type gets an Int64; for example "042"
								' becomes 42, and text beyond the Int64 range raises
								' OverflowException, which the Catch below handles like a format
								' error.
								OK_fldvalue = Convert.ToInt64(OK_fldvalue)
							End If
					End Select
					Catch
						DtOK_Table.Dispose()
						Idb.Dispose()
						dbClass.Dispose()
						Throw
					End Try

					' Field names and placeholders are appended in the same schema order so that
					' positions match, for example (Name,Age) values (@Name,@Age).
					If strOK_FIELD_LIST = "" Then
						strOK_FIELD_LIST = strOK_FIELD_NAME
					Else
						strOK_FIELD_LIST = strOK_FIELD_LIST & "," & strOK_FIELD_NAME
					End If
					If strOK_PARAMETER_LIST = "" Then
						strOK_PARAMETER_LIST = "@" & strOK_FIELD_NAME
					Else
						strOK_PARAMETER_LIST = strOK_PARAMETER_LIST & ",@" & strOK_FIELD_NAME
					End If
					' Key columns with a value also go into the returned clause as literals, with
					' numbers unquoted and other types quoted, for example Id=5 and Code='A''1'.
					If blnOK_PRIMARY_KEY = True Then
						If OK_WhereString = "" Then

							strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
							Select Case strOK_DATA_TYPE
								Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Decimal", "System.Double", "System.Single"
									OK_WhereString = strOK_FIELD_NAME & "=" & OK_fldvalue.ToString
								Case Else
									OK_WhereString = strOK_FIELD_NAME & "=" & ToSqlLiteral(OK_fldvalue)
							End Select

						Else
							strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
							Select Case strOK_DATA_TYPE
								Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Decimal", "System.Double", "System.Single"
									OK_WhereString = OK_WhereString & " and " & strOK_FIELD_NAME & "=" & OK_fldvalue.ToString
								Case Else
									OK_WhereString = OK_WhereString & " and " & strOK_FIELD_NAME & "=" & ToSqlLiteral(OK_fldvalue)
							End Select
						End If
					End If
					Dim ParaIns_insert As SqlParameter

					' The parameter name matches the placeholder added to the list above, and its
					' value is the converted number or the raw text.
					ParaIns_insert = New SqlParameter("@" & strOK_FIELD_NAME, OK_fldvalue)

					Idb.Parameters.Add(ParaIns_insert)
				End If
			End If
		Next
		' The schema table is no longer needed once the parameters are built; only the command and
		' helper are held during execution.
		DtOK_Table.Dispose()
		strOK_SQL_INSERT = "insert into " & strInsTableName & "(" & strOK_FIELD_LIST & ") values (" & strOK_PARAMETER_LIST & ")"
		Try
			If Not strOK_AUTO_INCREMENT_NAME = "" Then			'需要自动增长
				' The SELECT runs in the same batch as the INSERT, so ExecuteScalar returns the
				' identity value produced in this session.
				strOK_SQL_INSERT = strOK_SQL_INSERT + ";select @@IDENTITY"
				Idb.CommandText = strOK_SQL_INSERT
				Dim newKey As Object
				newKey = Idb.ExecuteScalar()
				' The new identity is written back to the page and appended to the clause, giving
				' for example Id=17, or Code='X' and Id=17.
				iocField = FieldValues.FindControl(strOK_AUTO_INCREMENT_NAME)
				iocField.iValue = CType(newKey, String)
				If OK_WhereString = "" Then
					OK_WhereString = OK_WhereString & strOK_AUTO_INCREMENT_NAME & "=" & CType(newKey, String)
				Else
					OK_WhereString = OK_WhereString & " and " & strOK_AUTO_INCREMENT_NAME & "=" & CType(newKey, String)
				End If
			Else
				Idb.CommandText = strOK_SQL_INSERT
				Idb.ExecuteNonQuery()
			End If
			' Keys are locked only after the statement succeeds, so a failed insert leaves them
			' editable for another try.
			Me.SetReadOnly(hashtable_PK_Column)
		Catch ex As SqlException
			' SQL Server error 2627 is a primary key or unique constraint violation and becomes
			' the text of message 0007; other SQL errors are wrapped with the statement and a <br>
			' for display on a page.
			If ex.Number = 2627 Then
				Throw New Exception(iMessage.GetMessage("0007", ""))
			Else
				Throw New Exception("Sql:" & strOK_SQL_INSERT & "<br>Err:" + ex.Message)
			End If

		Finally
			' Runs on success and on every error raised inside the Try, so the command and helper
			' are always released once execution starts.
			Idb.Dispose()
			dbClass.Dispose()
		End Try
		Return OK_WhereString

	End Function
	''' <summary>
	''' Updates the row whose primary key values come from key controls in a Table. Unlike the
	''' insert, empty control values are not skipped: an empty numeric field is stored as 0 and an
	''' empty text field is stored as an empty string.
	''' </summary>
	Public Overrides Sub db_Update(ByVal FieldValues As Table, ByVal _GID As String)

		Dim strOK_TABLE_NAME As String			'表名
		Dim strOK_FIELD_NAME As String			'字段名
		Dim strOK_FIELD_VALUE As Object			'字段值
		Dim blnOK_READ_ONLY As Boolean			'是否只读
		Dim blnOK_AUTO_INCREMENT As Boolean		'是否自动增长
		Dim blnOK_PRIMARY_KEY As Boolean		'是否主键
		Dim strOK_DATA_TYPE As String			'字段数据类型
		Dim strOK_AUTO_INCREMENT_NAME As String	'自动增长字段名

		Dim strOK_FIELD_LIST As String				'字段列表
		Dim strOK_PARAMETER_LIST As String			'参数列表


		Dim dtcolumnSchema As DataColumn
		Dim dtcolumn As DataColumn
		Dim OK_dtcolumnSchema As DataColumn

		Dim DtOK_Table As DataTable
		Dim Idb As System.Data.IDbCommand
		Dim Para As SqlParameter
		Dim OK_fldvalue As Object
		Dim iocField As Belneren.Web.UI.WebControls.iWebControl
		Dim strUParaList As String
		Dim strUWhereList As String

		Dim hashtable_PK_Column As New Hashtable

		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strOK_TABLE_NAME = Belneren.Web.Modular.ModularService.GetTableName(_GID)
		DtOK_Table = dbClass.GetDataTableSchemaOnly(strOK_TABLE_NAME)
		Idb = dbClass.GetCommand()

		For Each OK_dtcolumnSchema In DtOK_Table.Columns   '读取表Schema中的列组，本循环区别处只有字段名、是否主键、自动增长，data type，是否只读，参数值

			strOK_FIELD_NAME = OK_dtcolumnSchema.ColumnName
			blnOK_PRIMARY_KEY = False	'Initialize  Check if is primary key
			blnOK_READ_ONLY = OK_dtcolumnSchema.ReadOnly
			For Each OK_dtcolumn As DataColumn In DtOK_Table.PrimaryKey
				If strOK_FIELD_NAME = OK_dtcolumn.ColumnName Then
					blnOK_PRIMARY_KEY = True
					Exit For
				End If
			Next
			iocField = FieldValues.FindControl(strOK_FIELD_NAME)
			' A key column with no control stops the update before any SQL runs.
			If blnOK_PRIMARY_KEY And iocField Is Nothing Then
				DtOK_Table.Dispose()
				dbClass.Disconnect()
				Throw New Exception(strOK_FIELD_NAME & " is primary key ,but can't be found in page.Please check  whether " & strOK_FIELD_NAME & " is added at page.")

			End If
			If Not iocField Is Nothing Then
				blnOK_AUTO_INCREMENT = OK_dtcolumnSchema.AutoIncrement
				' The control's text is taken even when empty, so an empty Int32 or Decimal field
				' converts to 0 below.
				OK_fldvalue = iocField.iValue
				'根据字段的类型对字段值进行转换
				strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
				Try
				Select Case strOK_DATA_TYPE
					Case "System.Decimal", "System.Single", "System.Double"
						If OK_fldvalue = "" Then
							OK_fldvalue = Convert.ToInt32(0)
						Else
							OK_fldvalue = Convert.ToDecimal(OK_fldvalue)
						End If

					Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
						If OK_fldvalue = "" Then
							OK_fldvalue = Convert.ToInt32(0)
						Else
							OK_fldvalue = Convert.ToInt64(OK_fldvalue)
						End If
				End Select
				Catch
					DtOK_Table.Dispose()
					Idb.Dispose()
					dbClass.Dispose()
					Throw
				End Try


				' Non-key columns go into SET unless they auto-increment or are read-only; key
				' columns go into WHERE joined by and, and their controls are locked straight
				' away.
				If Not blnOK_PRIMARY_KEY = True Then
					If Not blnOK_AUTO_INCREMENT = True And Not blnOK_READ_ONLY = True Then
						If strUParaList = "" Then
							strUParaList = strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
						Else
							strUParaList = strUParaList & "," & strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
						End If
					End If
				Else
					iocField.ReadOnly = True

					If strUWhereList = "" Then
						strUWhereList = strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
					Else
						strUWhereList = strUWhereList + " and " & strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
					End If

				End If
				' A parameter is added for every column that has a control, even one that appears
				' in neither the SET list nor the WHERE list.
				Dim ParaUD As SqlParameter

				ParaUD = New SqlParameter("@" & strOK_FIELD_NAME, OK_fldvalue)

				Idb.Parameters.Add(ParaUD)

			End If
		Next
		DtOK_Table.Dispose()


		Dim strSqlStr As String
		' For example update T set Name=@Name,Age=@Age where Id=@Id.
		strSqlStr = "update " & strOK_TABLE_NAME & " set " & strUParaList & " where " & strUWhereList
		Try

			Idb.CommandText = strSqlStr
			Idb.ExecuteNonQuery()
		Catch ex As SqlException
			' Only SqlException is wrapped with the statement text; any other error propagates
			' unchanged through the Finally block.
			Throw New Exception("Sql:" & strSqlStr & "<br>Err:" + ex.Message)
		Finally
			Idb.Dispose()
			dbClass.Dispose()
		End Try


	End Sub
	''' <summary>
	''' Deletes by primary key, taking each key value from a NameValueCollection keyed by column
	''' name rather than from controls. Unlike the panel overload, it does not check that each key
	''' name is present in the collection.
	''' </summary>
	Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)
		Dim strTableName As String				'表名
		Dim strFieldName As String				'字段名
		Dim fldvalue As Object
		Dim strWhereList As String			'条件语句
		Dim OK_dtcolumnSchema As DataColumn
		Dim oleInsIDbCommand As Idbcommand
		Dim oleInsParameter As SqlParameter
		Dim strDelSql As String
		Dim DtOK_Table As DataTable
		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strTableName = ModularService.GetTableName(_GID)
		DtOK_Table = dbClass.GetDataTableSchemaOnly(strTableName)
		oleInsIDbCommand = dbClass.GetCommand()
		Dim OK_dtcolumn As DataColumn
		' Only primary key columns are read, in the order of the schema's PrimaryKey array.
		For Each OK_dtcolumn In DtOK_Table.PrimaryKey	'只对主键作处理，获取key的参数列表


			strFieldName = OK_dtcolumn.ColumnName
			If strWhereList = "" Then
				strWhereList = strFieldName & "=" & "@" & strFieldName
			Else
				strWhereList = strWhereList & " and " & strFieldName & "=" & "@" & strFieldName
			End If
			fldvalue = FieldValues(strFieldName)
			oleInsParameter = New SqlParameter("@" & strFieldName, fldvalue)
			oleInsIDbCommand.Parameters.Add(oleInsParameter)
		Next
		DtOK_Table.Dispose()

		' For example delete from T where Id=@Id and Line=@Line.
		strDelSql = "delete from " & strTableName & " where " & strWhereList

		Try
			oleInsIDbCommand.CommandText = strDelSql

			oleInsIDbCommand.ExecuteNonQuery()


		Catch saEx As Exception
			' Any failure is rethrown with the original message, then a line break, then the
			' statement text.
			Throw New Exception(saEx.Message + vbCrLf + strDelSql)
		Finally
			oleInsIDbCommand.Dispose()
			dbClass.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Inserts one row from the controls in an iPanel and returns the names and values of the key
	''' columns it inserted that do not auto-increment. The identity value is written back to the
	''' page but is not part of the returned collection.
	''' </summary>
	Public Overrides Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
		'Module变量定义
		Dim strOK_TABLE_NAME As String			'表名
		Dim strOK_FIELD_NAME As String			'字段名
		' Because this variable is a String, the number produced by a conversion is turned back
		' into text, so "007" on an Int32 column is sent as "7".
		Dim strOK_FIELD_VALUE As String			'字段值
		Dim blnOK_READ_ONLY As Boolean			'是否只读
		Dim blnOK_AUTO_INCREMENT As Boolean		'是否自动增长
		Dim blnOK_PRIMARY_KEY As Boolean		'是否主键
		Dim strOK_DATA_TYPE As String			'字段数据类型
		Dim strOK_AUTO_INCREMENT_NAME As String	'自动增长字段名
		Dim strOK_KEY_FIELDSNAME As String	'主键值
		Dim nvcOK_WhereKeyValues As New NameValueCollection '主键字段值的collection
		Dim strOK_FIELD_LIST As String				'字段列表
		Dim strOK_PARAMETER_LIST As String			'参数列表

		'定义Schema变量
		Dim dtcolumnSchema As DataColumn
		Dim dtcolumn As DataColumn
		Dim OK_dtcolumnSchema As DataColumn
		Dim oleTableSchema As DataTable

		' 定义命令变量
		Dim oleInsIDbCommand As System.Data.IDbCommand		'用来执行命令的String类型实例

		' 定义参数变量
		Dim oleInsParameter As SqlParameter 		'传递insert SQL语句用的参数
		Dim fldvalue As Object													'参数的值
		Dim iocField As Belneren.Web.UI.WebControls.iWebControl
		Dim AutoIncreaseValue As Object   '记录自增内容

		'定义insert变量
		Dim strInsTableName As String					'insert语句的表名
		Dim strInsFieldList As String					'insert语句的字段列表
		Dim strInsParaList As String					'insert语句的参数列表
		Dim strSqlStr As String					'insert语句


		' 存放insert SQL语句想要插入数据的名和值的 NameValueCollection
		Dim nvcWhereKeyValues As New NameValueCollection '主键字段值的collectio
		' The collection returned to the caller: only key columns that do not auto-increment and
		' that had a value.
		Dim oleInsertNVC As New NameValueCollection		' NameValueCollection for insert SQL
		' Controls to lock after success, limited to the same key columns as the returned
		' collection.
		Dim oleInsert_NotR_PK_Columns As New Hashtable
		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass

		strInsTableName = ModularService.GetTableName(_GID)
		oleTableSchema = dbClass.GetDataTableSchemaOnly(strInsTableName)
		oleInsIDbCommand = dbClass.GetCommand()

		For Each OK_dtcolumnSchema In oleTableSchema.Columns
			strOK_FIELD_NAME = OK_dtcolumnSchema.ColumnName
			blnOK_PRIMARY_KEY = False	'Initialize  Check if is primary key
			blnOK_READ_ONLY = OK_dtcolumnSchema.ReadOnly
			For Each OK_dtcolumn As DataColumn In oleTableSchema.PrimaryKey
				If strOK_FIELD_NAME = OK_dtcolumn.ColumnName Then
					blnOK_PRIMARY_KEY = True
					Exit For
				End If
			Next
			iocField = FieldValues.FindControl(strOK_FIELD_NAME)
			If blnOK_PRIMARY_KEY And iocField Is Nothing Then
				oleTableSchema.Dispose()
				dbClass.Disconnect()
				Throw New Exception(strOK_FIELD_NAME & " is primary key ,but can't be found in page.Please check  whether " & strOK_FIELD_NAME & " is added at page.")
			End If
			' The auto-increment name is recorded before the control check, unlike the Table
			' overload, so the identity path runs even if the page has no control for that column.
			blnOK_AUTO_INCREMENT = OK_dtcolumnSchema.AutoIncrement
			If blnOK_AUTO_INCREMENT = True Then		'自动增长的字段，记录字段名，不插入
				strOK_AUTO_INCREMENT_NAME = strOK_FIELD_NAME
			End If
			If Not iocField Is Nothing Then		'在ioc中找到了 表中所有的字段，需要判断是否主键和自动增长。是主键并且不自动增长加到主键Collection中。不是自动增长并且不只读并且有值的字段值(通过IOC控件获得)放到insert SQL的参数中
				If Not blnOK_AUTO_INCREMENT = True And Not blnOK_READ_ONLY = True And Not iocField.iValue = "" Then
					strOK_FIELD_VALUE = iocField.iValue
					'根据字段的类型对字段值进行转换
					strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
					Try
					Select Case strOK_DATA_TYPE
						Case "System.Decimal", "System.Single", "System.Double"
							If strOK_FIELD_VALUE = "" Then
								strOK_FIELD_VALUE = Convert.ToInt32(0)
							Else
								strOK_FIELD_VALUE = Convert.ToDecimal(strOK_FIELD_VALUE)
							End If

						Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
							If strOK_FIELD_VALUE = "" Then
								strOK_FIELD_VALUE = Convert.ToInt32(0)
							Else
								strOK_FIELD_VALUE = Convert.ToInt64(strOK_FIELD_VALUE)
							End If

					End Select
					Catch
						oleTableSchema.Dispose()
						oleInsIDbCommand.Dispose()
						dbClass.Dispose()
						Throw
					End Try
					If strOK_FIELD_LIST = "" Then
						strOK_FIELD_LIST = strOK_FIELD_NAME
					Else
						strOK_FIELD_LIST = strOK_FIELD_LIST & "," & strOK_FIELD_NAME
					End If
					If strOK_PARAMETER_LIST = "" Then
						strOK_PARAMETER_LIST = "@" & strOK_FIELD_NAME
					Else
						strOK_PARAMETER_LIST = strOK_PARAMETER_LIST & ",@" & strOK_FIELD_NAME
					End If
					' Key values are recorded only when the column has a value and is writable, so
					' a key left empty is neither returned nor locked.
					If blnOK_PRIMARY_KEY = True And Not blnOK_AUTO_INCREMENT = True Then
						oleInsertNVC.Add(strOK_FIELD_NAME, strOK_FIELD_VALUE)
						oleInsert_NotR_PK_Columns.Item(strOK_FIELD_NAME) = iocField
					End If
					oleInsParameter = New SqlParameter("@" & strOK_FIELD_NAME, strOK_FIELD_VALUE)
					oleInsIDbCommand.Parameters.Add(oleInsParameter)
				End If

			End If
		Next
		oleTableSchema.Dispose()

		'End Module变量定义

		'Module实现

		strSqlStr = "insert into " & strInsTableName & "(" & strOK_FIELD_LIST & ") values (" & strOK_PARAMETER_LIST & ")"

		Try
			If Not strOK_AUTO_INCREMENT_NAME = "" Then			'需要自动增长的用这个
				strSqlStr = strSqlStr & ";select @@IDENTITY"     '使用SQL的返回值作为自增的结果
				oleInsIDbCommand.CommandText = strSqlStr
				AutoIncreaseValue = oleInsIDbCommand.ExecuteScalar()
				iocField = FieldValues.FindControl(strOK_AUTO_INCREMENT_NAME)
				' The identity goes back to the page only when a matching control exists;
				' otherwise the value is read and dropped.
				If Not iocField Is Nothing Then
					iocField.iValue = CType(AutoIncreaseValue, String)
				End If
			Else
				oleInsIDbCommand.CommandText = strSqlStr
				oleInsIDbCommand.ExecuteNonQuery()
			End If
			' Only the recorded key controls are locked, and only after the insert succeeds.
			Me.SetReadOnly(oleInsert_NotR_PK_Columns)
		Catch oleExcep As SqlException
			If oleExcep.Number = 2627 Then
				Throw New Exception(iMessage.GetMessage("0007", ""))
			Else
				Throw New Exception("Sql:" + strSqlStr + "<br>Err:" + oleExcep.Message)
			End If
		Finally
			oleInsIDbCommand.Dispose()
			dbClass.Dispose()
		End Try

		' For example a table keyed by Code with an identity Id returns a collection holding Code
		' alone.
		Return oleInsertNVC
	End Function
	''' <summary>
	''' Updates a row from an iPanel exactly as the Table overload does and returns the key names
	''' with their converted values, for example "05" on an Int32 key is returned as "5".
	''' </summary>
	Public Overrides Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
		'Module变量定义
		Dim strOK_TABLE_NAME As String			'表名
		Dim strOK_FIELD_NAME As String			'字段名
		Dim strOK_FIELD_VALUE As Object			'字段值
		Dim blnOK_READ_ONLY As Boolean			'是否只读
		Dim blnOK_AUTO_INCREMENT As Boolean		'是否自动增长
		Dim blnOK_PRIMARY_KEY As Boolean		'是否主键
		Dim strOK_DATA_TYPE As String			'字段数据类型
		Dim strOK_AUTO_INCREMENT_NAME As String	'自动增长字段名
		Dim strOK_KEY_FIELDSNAME As String	'主键值
		Dim nvcOK_WhereKeyValues As New NameValueCollection '主键字段值的collection
		Dim strOK_FIELD_LIST As String				'字段列表
		Dim strOK_PARAMETER_LIST As String			'参数列表


		Dim dtcolumnSchema As DataColumn
		Dim dtcolumn As DataColumn
		Dim OK_dtcolumnSchema As DataColumn

		Dim OK_WhereString As String				'WHERE子句
		Dim DtOK_Table As DataTable
		Dim Idb As System.Data.IDbCommand
		Dim Para As SqlParameter
		Dim OK_fldvalue As Object
		Dim iocField As Belneren.Web.UI.WebControls.iWebControl
		Dim ok_WhereList As String
		Dim strOK_SQL_UPDATE As String
		' Collects key column values for the caller as the loop meets them; the collection is
		' returned after a successful update.
		Dim nvcInstance As New NameValueCollection

		'Module变量定义,初始化
		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strOK_TABLE_NAME = Belneren.Web.Modular.ModularService.GetTableName(_GID)
		DtOK_Table = dbClass.GetDataTableSchemaOnly(strOK_TABLE_NAME)
		Idb = dbClass.GetCommand()

		For Each OK_dtcolumnSchema In DtOK_Table.Columns

			strOK_FIELD_NAME = OK_dtcolumnSchema.ColumnName
			blnOK_PRIMARY_KEY = False	'Initialize  Check if is primary key
			blnOK_READ_ONLY = OK_dtcolumnSchema.ReadOnly
			For Each OK_dtcolumn As DataColumn In DtOK_Table.PrimaryKey
				If strOK_FIELD_NAME = OK_dtcolumn.ColumnName Then
					blnOK_PRIMARY_KEY = True
					Exit For
				End If
			Next
			iocField = FieldValues.FindControl(strOK_FIELD_NAME)
			If blnOK_PRIMARY_KEY And iocField Is Nothing Then
				DtOK_Table.Dispose()
				dbClass.Disconnect()
				Throw New Exception(strOK_FIELD_NAME & " is primary key ,but can't be found in page.Please check  whether " & strOK_FIELD_NAME & " is added at page.")

			End If
			If Not iocField Is Nothing Then
				blnOK_AUTO_INCREMENT = OK_dtcolumnSchema.AutoIncrement
				OK_fldvalue = iocField.iValue

				'根据字段的类型对字段值进行转换
				strOK_DATA_TYPE = OK_dtcolumnSchema.DataType.ToString
				Try
				Select Case strOK_DATA_TYPE
					Case "System.Decimal", "System.Single", "System.Double"
						If OK_fldvalue = "" Then
							OK_fldvalue = Convert.ToInt32(0)
						Else
							OK_fldvalue = Convert.ToDecimal(OK_fldvalue)
						End If

					Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
						If OK_fldvalue = "" Then
							OK_fldvalue = Convert.ToInt32(0)
						Else
							OK_fldvalue = Convert.ToInt64(OK_fldvalue)
						End If

				End Select
				Catch
					DtOK_Table.Dispose()
					Idb.Dispose()
					dbClass.Dispose()
					Throw
				End Try


				' Non-key columns go into the SET list unless they auto-increment or are
				' read-only; key columns go into the WHERE list, into the returned collection, and
				' are locked.
				If blnOK_PRIMARY_KEY <> True Then
					If Not blnOK_AUTO_INCREMENT = True And Not blnOK_READ_ONLY = True Then
						If strOK_FIELD_LIST = "" Then
							strOK_FIELD_LIST = strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
						Else
							strOK_FIELD_LIST = strOK_FIELD_LIST & "," & strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
						End If
					End If
				Else

					If ok_WhereList = "" Then
						ok_WhereList = strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
					Else
						ok_WhereList = ok_WhereList & " and " & strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
					End If
					nvcInstance.Add(strOK_FIELD_NAME, OK_fldvalue)
					iocField.ReadOnly = True
				End If
				Dim OK_ParaUpd As SqlParameter

				OK_ParaUpd = New SqlParameter("@" & strOK_FIELD_NAME, OK_fldvalue)

				Idb.Parameters.Add(OK_ParaUpd)

			End If
		Next
		DtOK_Table.Dispose()
		'Module变量定义,初始化

		'Module实现
		strOK_SQL_UPDATE = "update " & strOK_TABLE_NAME & " set " & strOK_FIELD_LIST & " where " & ok_WhereList

		Try
			Idb.CommandText = strOK_SQL_UPDATE
			Idb.ExecuteNonQuery()
		Catch ex As SqlException
			Throw New Exception("Sql:" + strOK_SQL_UPDATE + "<br>Err:" + ex.Message)
		Finally
			Idb.Dispose()
			dbClass.Dispose()
		End Try

		Return nvcInstance
	End Function
	''' <summary>
	''' Reads the row whose primary key values are given URL-encoded in _KeyValues, fills controls
	''' with the same names from the first row found, and returns an array. Slot 0 holds the decoded
	''' key values and slot 1 the row values as page text. ReDim with 2 creates three slots, and the
	''' third stays Nothing.
	''' </summary>
	Public Overrides Function db_Query(ByVal FieldValues As iPanel, ByVal _GID As String, ByVal _KeyValues As NameValueCollection) As NameValueCollection()

		'Module的变量定义
		Dim MyOleSelDR As System.Data.IDataReader

		Dim strOK_TABLE_NAME As String			'表名
		Dim strOK_FIELD_NAME As String			'字段名
		Dim strOK_FIELD_VALUE As String			'字段值
		Dim blnOK_READ_ONLY As Boolean			'是否只读
		Dim strOK_DATA_TYPE As String			'字段数据类型

		Dim strOK_KEY_FIELDSNAME As String	'主键值

		' Decoded key values, returned in slot 0.
		Dim nva_para As New System.Collections.Specialized.NameValueCollection	'传入参数中包含的keyvalue
		' Row values as they were written to the controls, returned in slot 1.
		Dim nvaOK_Row As New System.Collections.Specialized.NameValueCollection	'查询返回的字段值
		Dim strOK_FIELD_LIST As String				'字段列表
		Dim strOK_WhereList As String					'参数列表
		Dim Para As SqlParameter
		Dim oleSelColumnSchema As DataColumn
		Dim oleTableSchema As DataTable
		Dim oleSelCommand As System.Data.IDbCommand
		' Key column names, used later to decide which controls become read-only.
		Dim arySelColumnName As New ArrayList
		Dim oleDBWhereString As String				'WHERE子句
		Dim strSelTableName As String				'表名

		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strSelTableName = ModularService.GetTableName(_GID)
		oleTableSchema = dbClass.GetDataTableSchemaOnly(strSelTableName)
		oleSelCommand = dbClass.GetCommand()


		For Each oleSelColumnSchema In oleTableSchema.Columns
			strOK_FIELD_NAME = oleSelColumnSchema.ColumnName
			Dim OK_dtcolumn As DataColumn
			Dim blnOK_PRIMARY_KEY As Boolean = False
			For Each OK_dtcolumn In oleTableSchema.PrimaryKey '查询时只用主键作为参数，因而只对主键获取key的参数列表
				If strOK_FIELD_NAME = OK_dtcolumn.ColumnName Then
					blnOK_PRIMARY_KEY = True
					Exit For
				End If
			Next
			If blnOK_PRIMARY_KEY Then
				' Key values arrive URL-encoded, so they are decoded first; for example A%2B1
				' becomes A+1, while a plain + decodes to a space.
				strOK_FIELD_VALUE = System.Web.HttpUtility.UrlDecode(_KeyValues(strOK_FIELD_NAME))
				'NameValueCollection传入的参数包含value，并且做URLEncode，因而进行URLDecode
				If strOK_WhereList = "" Then
					strOK_WhereList = strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
				Else
					strOK_WhereList = strOK_WhereList & " and " & strOK_FIELD_NAME & "=" & "@" & strOK_FIELD_NAME
				End If
				'对主键的ICE作设定
				Para = New SqlParameter("@" & strOK_FIELD_NAME, strOK_FIELD_VALUE)
				oleSelCommand.Parameters.Add(Para)
				nva_para.Add(strOK_FIELD_NAME, strOK_FIELD_VALUE)
				' Remembered so that key controls can be locked when the row is loaded.
				arySelColumnName.Add(strOK_FIELD_NAME)
			End If
		Next
		oleTableSchema.Dispose()


		Dim ioc As Belneren.Web.UI.WebControls.iWebControl
		Dim strSelSql As String
		strSelSql = "select * from " & strSelTableName & " where " & strOK_WhereList
		Try

			oleSelCommand.CommandText = strSelSql
			MyOleSelDR = oleSelCommand.ExecuteReader()
			' Only the first row is read; if none matches, the controls are left as they were and
			' slot 1 is empty.
			If MyOleSelDR.Read Then
				Dim iFielCount As Integer = MyOleSelDR.FieldCount - 1
				Dim i As Integer
				For i = 0 To iFielCount
					strOK_FIELD_NAME = MyOleSelDR.GetName(i)
					ioc = FieldValues.FindControl(strOK_FIELD_NAME)
					If Not ioc Is Nothing Then
						If Not IsDBNull(MyOleSelDR(i)) Then
							Dim strfieldType As String
							strfieldType = MyOleSelDR.GetFieldType(i).ToString
							' Booleans become "1" or "0", binary data becomes an empty string,
							' Guids use the hyphenated form, and other types use CType to String.
							If strfieldType = "System.Boolean" Then
								If MyOleSelDR.GetValue(i) = True Then
									strOK_FIELD_VALUE = "1"
								ElseIf MyOleSelDR.GetValue(i) = False Then
									strOK_FIELD_VALUE = "0"
								End If
							ElseIf strfieldType = "System.Byte[]" Then
								strOK_FIELD_VALUE = ""
							ElseIf strfieldType = "System.DateTime" Then
								' In a custom format a "/" stands for the DateSeparator of the
								' format provider, so setting it here makes the output use a slash
								' in every culture; the time part is dropped.
								Dim DateFormatInfo As New System.Globalization.DateTimeFormatInfo
								DateFormatInfo.DateSeparator = "/"
								Dim dtimCurrentDate As DateTime = MyOleSelDR.GetDateTime(i)
								strOK_FIELD_VALUE = dtimCurrentDate.ToString("yyyy/MM/dd", DateFormatInfo)

							ElseIf strfieldType = "System.Guid" Then
								Dim guiParameter As Guid
								guiParameter = MyOleSelDR.GetGuid(i)
								strOK_FIELD_VALUE = guiParameter.ToString
							Else
								strOK_FIELD_VALUE = CType(MyOleSelDR.GetValue(i), String)
							End If
							ioc.iValue = strOK_FIELD_VALUE
							nvaOK_Row.Add(strOK_FIELD_NAME, strOK_FIELD_VALUE)
						Else
							' A database NULL clears the control and is returned as an empty
							' string.
							ioc.iValue = ""
							nvaOK_Row.Add(strOK_FIELD_NAME, "")
						End If
						' Key controls become read-only and all others editable, so controls
						' locked by an earlier insert or update are unlocked here.
						ioc.ReadOnly = arySelColumnName.Contains(strOK_FIELD_NAME)
					End If
				Next
			End If

			Dim nvaChildReturn() As System.Collections.Specialized.NameValueCollection

			ReDim nvaChildReturn(2)
			nvaChildReturn(0) = New System.Collections.Specialized.NameValueCollection
			nvaChildReturn(0) = nva_para
			nvaChildReturn(1) = New System.Collections.Specialized.NameValueCollection
			nvaChildReturn(1) = nvaOK_Row
			Return nvaChildReturn
		Catch oleExcep As SqlException
			Throw New Exception("SQL:" + strSelSql + "<br>Err:" + oleExcep.Message)
		Catch ex As Exception
			Throw ex
		Finally
			' Close the datareader and our connection
			If Not MyOleSelDR Is Nothing Then
				MyOleSelDR.Close()
			End If
			oleSelCommand.Dispose()
			dbClass.Dispose()
		End Try
	End Function
	''' <summary>
	''' Deletes by primary key, taking each key value from the control of the same name in an
	''' iPanel; a missing key control aborts with the schema, command and helper released.
	''' </summary>
	Public Overrides Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)
		Dim strTableName As String				'表名
		Dim strFieldName As String				'字段名
		Dim strFldValue As Object				'字段的值
		Dim iocField As Belneren.Web.UI.WebControls.iWebControl
		Dim strWhereList As String			'条件语句
		Dim oleDtColumn As DataColumn
		Dim oleInsDbCommand As Idbcommand
		Dim oleInsParameter As SqlParameter
		Dim strDelSql As String
		Dim oleTableSchema As DataTable
		Dim dbClass As iMdb
		dbClass = DbSelector.GetDbClass
		strTableName = ModularService.GetTableName(_GID)
		oleTableSchema = dbClass.GetDataTableSchemaOnly(strTableName)
		oleInsDbCommand = dbClass.GetCommand()
		For Each oleDtColumn In oleTableSchema.PrimaryKey		'只对主键作处理，获取key的参数列表
			strFieldName = oleDtColumn.ColumnName
			iocField = FieldValues.FindControl(strFieldName)
			If iocField Is Nothing Then
				oleTableSchema.Dispose()
				oleInsDbCommand.Dispose()
				dbClass.Dispose()
				Throw New Exception(strFieldName & " is primary key ,but can't be found in page.Please check  whether " & strFieldName & " is added at page.")
			End If
			If strWhereList = "" Then
				strWhereList = strFieldName & "=" & "@" & strFieldName
			Else
				strWhereList = strWhereList & " and " & strFieldName & "=" & "@" & strFieldName
			End If
			' The control's raw text is passed without type conversion, so SQL Server converts it
			' to the column's type when the statement runs.
			oleInsParameter = New SqlParameter("@" & strFieldName, iocField.iValue)
			oleInsDbCommand.Parameters.Add(oleInsParameter)
		Next
		oleTableSchema.Dispose()
		Try
			strDelSql = "delete from " & strTableName & " where " & strWhereList
			oleInsDbCommand.CommandText = strDelSql
			oleInsDbCommand.ExecuteNonQuery()
		Catch oleExcep As SqlException
			' SQL errors are wrapped with the statement text, while other exceptions are rethrown
			' unchanged after the Finally block runs.
			Throw New Exception("SQL:" + strDelSql + "<br>Err:" + oleExcep.Message)
		Catch ex As Exception
			Throw ex
		Finally
			oleInsDbCommand.Dispose()
			dbClass.Dispose()
		End Try

	End Sub

End Class
