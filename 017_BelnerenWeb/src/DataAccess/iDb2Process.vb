' Turns web form controls, name/value collections and DataTables into INSERT, UPDATE, DELETE and
' SELECT statements run through OleDb commands. It reads the table schema with
' db.GetDataTableSchemaOnly to decide which columns are keys, read-only or auto-increment. Each
' method walks the schema columns and matches them to controls found by column name or to
' collection keys. It then builds column lists and WHERE text with DbSelector.ParameterHead
' placeholders and adds parameters in the same order as those placeholders, replacing empty input
' with type-based defaults. The provider in db is shared by all methods, and every
' statement-running method disposes or disconnects it in a Finally block; the _GID overloads wrap
' the plain NV_ methods with DB_Behavior calls before and after.
Imports Belneren.Web.UI.WebControls
Imports System.Data.OleDb
Namespace DataAccess
Public Class iDb2Process
  Inherits BaseDataProcess
  Implements IDisposable
  ''' <summary>
  ''' Data provider obtained from DbSelector in the constructor. Every method reads schemas and
  ''' commands through it, and the statement-running methods dispose or disconnect it when they
  ''' finish, so it is state shared across all calls on one instance.
  ''' </summary>
  Private db As BaseDataProvider = Nothing
  ''' <summary>
  ''' Set by Dispose(Boolean); nothing else in the class reads it.
  ''' </summary>
  Private disposedValue As Boolean = False

  ''' <summary>
  ''' Gets the provider from DbSelector.GetDbClass with no arguments, leaving the choice of
  ''' connection to DbSelector.
  ''' </summary>
  Public Sub New()
    MyBase.new()
    db = DbSelector.GetDbClass()
  End Sub
  ''' <summary>
  ''' Passes the given connection string and database type to DbSelector.GetDbClass instead.
  ''' </summary>
  Public Sub New(ByVal ConnectionString As String, DataBaseType As DbType)
    MyBase.new()
    db = DbSelector.GetDbClass(ConnectionString, DataBaseType)
  End Sub

  ''' <summary>
  ''' Formats a key value as an SQL numeric literal for the WHERE text returned by the Table-based
  ''' db_Insert. Convert.ToDecimal throws on values it cannot convert. The invariant culture keeps a
  ''' period as the decimal separator, so 12.5D becomes "12.5" whatever the server culture is.
  ''' </summary>
  Private Shared Function NumericLiteral(ByVal value As Object) As String
    Return Convert.ToDecimal(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
  End Function

  ''' <summary>
  ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
  ''' becomes O''Neil; the caller supplies the surrounding quotes.
  ''' </summary>
  Private Shared Function TextLiteral(ByVal value As Object) As String
    Return CStr(value).Replace("'", "''")
  End Function

  ''' <summary>
  ''' Inserts one row from controls in a Table whose IDs equal column names, and returns WHERE text
  ''' that identifies the new row with literal values. Columns without a matching control are
  ''' skipped, except primary keys, which must have one. A column whose field type is "idy" gets
  ''' GetDefineDF(...) &amp; ".NEXTVAL" written straight into the VALUES list and is read back
  ''' through CURRVAL afterwards. Other writable columns get a placeholder and a parameter each, in
  ''' column order.
  ''' </summary>
  Public Overrides Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String

    Dim sTableName As String = ModularService.GetTableName(_GID)
    ' The schema-only table supplies column types, ReadOnly flags and the PrimaryKey array used
    ' for every decision below.
    Dim dtMain As DataTable = db.GetDataTableSchemaOnly(sTableName)
    Dim o As Object
    Dim sIdentityField As String
    Dim bIdentity As Boolean
    Dim sfieldsname As String
    Dim svaluename As String
    Dim sClause As String
    Dim fieldname As String
    Dim fieldtype As String
    Dim fieldvalue As Object

    ' One command collects all parameters in the order the columns are visited, so they line up
    ' with the placeholders gathered in svaluename.
    Dim cmd As OleDbCommand = db.GetCommand()
    ' Key controls collected here are handed to SetReadOnly only after the insert has succeeded.
    Dim hsPrimaryKeys As New Hashtable

    For Each dc As DataColumn In dtMain.Columns
      fieldname = dc.ColumnName
      Dim isPriKey As Boolean = False
      Dim [ReadOnly] As Boolean = dc.ReadOnly
      For Each pk As DataColumn In dtMain.PrimaryKey
        If fieldname = pk.ColumnName Then
          isPriKey = True
          Exit For
        End If
      Next
      Dim iw As iWebControl = FieldValues.FindControl(fieldname)

      ' A key column without a control would leave the insert and the returned clause without that
      ' key, so the schema table and provider are released and the call fails, naming the column.
      If isPriKey And iw Is Nothing Then
        dtMain.Dispose()
        db.Dispose()
        Throw New Exception(fieldname & " is primary key ,but can't be found in page.Please check  whether " & _
                            fieldname & " is added at page.")
      End If
      If Not (iw Is Nothing) Then  '说明字段存在
        ' Remembered only for the SetReadOnly call after a successful insert.
        If isPriKey Then hsPrimaryKeys(fieldname) = iw
        ' A failed type lookup is treated as an ordinary column type rather than aborting the
        ' insert.
        Try
          fieldtype = ModularService.GetFieldTypeA(_GID, fieldname)
        Catch ex As Exception
          fieldtype = ""
        End Try


        If fieldtype = "idy" Then  '单据编号
          ' The NEXTVAL expression is kept as text in o and later concatenated into the SQL; it is
          ' not bound as a parameter.
          o = ModularService.GetDefineDF(_GID, fieldname) & ".NEXTVAL"
          bIdentity = True
        Else
          bIdentity = False
        End If



        ' Only the last "idy" column visited is remembered, and only that column is read back
        ' after the insert.
        If bIdentity Then sIdentityField = fieldname
        If iw.iValue <> "" Then
          ' For an "idy" column o keeps the NEXTVAL text; for any other column it takes the
          ' control's text.
          If fieldtype <> "idy" Then o = iw.iValue
          ' Fallback for an empty o: numeric column types get 0, every other type a single space.
          If o Is Nothing Or o = "" Then
            Select Case dc.DataType.ToString
              Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                o = 0
              Case Else
                o = " "
            End Select
          End If
          ' Ordinary writable columns add a name and a placeholder; read-only columns are left out
          ' of the statement entirely.
          If Not bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              If fieldtype = "idy" Then
                svaluename = o
              Else
                svaluename = DbSelector.ParameterHead
              End If
            Else
              If fieldtype = "idy" Then
                svaluename = svaluename + ("," + o)
              Else
                svaluename = svaluename & "," & DbSelector.ParameterHead
              End If
            End If
          ElseIf bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              svaluename = o
            Else
              svaluename = svaluename + ("," + o)
            End If
          End If
          ' Non-identity key columns build the returned clause with inline literals rather than
          ' placeholders, so it stays usable after the command is gone. E.g. keys Code (text) and
          ' Seq (Int32) holding A'1 and 3 give Code='A''1' and Seq=3.
          If isPriKey And Not bIdentity Then

            If sClause = "" Then
              Select Case dc.DataType.ToString
                Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                  sClause = fieldname & "=" & NumericLiteral(o)
                Case Else
                  sClause = fieldname & "='" & TextLiteral(o) & "'"
              End Select
            Else
              Select Case dc.DataType.ToString
                Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                  sClause = sClause & (" and " & fieldname & "=" & NumericLiteral(o))
                Case Else
                  sClause = sClause & (" and " & fieldname & "='" & TextLiteral(o) & "'")
              End Select

            End If
          End If
          ' Exactly the columns that received a placeholder get a parameter, keeping count and
          ' order equal. "idy" columns are excluded because their value is inline SQL.
          If fieldtype <> "idy" And Not [ReadOnly] Then
            Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, o)
            cmd.Parameters.Add(p)
          End If
        Else
          ' An empty control on an "idy" column still contributes the NEXTVAL text, so a value is
          ' generated even when the page left it blank. Empty controls on other columns are left
          ' out of the insert.
          If bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              svaluename = o
            Else
              svaluename = svaluename + ("," + o)
            End If
          End If
        End If
      End If
    Next
    dtMain.Dispose()
    ' E.g. columns Id ("idy") and Name give insert into T(Id,Name) values (X.NEXTVAL,P), where X
    ' is the GetDefineDF result and P is DbSelector.ParameterHead, with one parameter for Name.
    Dim sSQL As String = "insert into " & sTableName & "(" & sfieldsname & ") values (" & svaluename & ")"
    Try
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
      ' When an "idy" column was inserted, its value is fetched through CURRVAL, copied into the
      ' control and appended unquoted to the returned clause.
      If Not sIdentityField = "" Then

        sSQL = "Select " & ModularService.GetDefineDF(_GID, sIdentityField) & ".CURRVAL as aa from " & _
               sTableName & " Where rownum=1"
        Dim dr As OleDbDataReader
        dr = db.GetDataReader(sSQL)
        If dr.Read Then
          Dim ciw As iWebControl = FieldValues.FindControl(sIdentityField)
          ciw.iValue = CStr(dr.GetValue(0))
          If sClause = "" Then
            sClause = sClause + sIdentityField + "=" + CStr(dr.GetValue(0))
          Else
            sClause = sClause + " and " + sIdentityField + "=" + CStr(dr.GetValue(0))
          End If
        End If
        dr.Close()
      End If
      ' Reached only after the insert, and any read-back, succeeded.
      SetReadOnly(hsPrimaryKeys)
    Catch ex As Exception
      ' Logs the message through iMessage.ErrMsgLog, then rethrows the same exception to the
      ' caller.
      Belneren.Web.Utility.iMessage.ErrMsgLog(ex.Message)
      Throw ex
    Finally
      cmd.Dispose()
      ' The provider is disposed on every exit from the Try block, so this instance's db has been
      ' released when the method returns.
      db.Dispose()
    End Try
    ' Empty when there were no non-identity keys with values and no "idy" column.
    Return sClause
  End Function

  ''' <summary>
  ''' Updates one row from Table controls. Writable non-key columns go into SET and every primary
  ''' key into WHERE, each as a placeholder with a parameter. Key controls are marked ReadOnly as
  ''' they are visited, so the page cannot edit the identifying values afterwards.
  ''' </summary>
  Public Overrides Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, _
                                 ByVal _GID As String)
    Dim fieldname As String
    Dim fieldvalue As Object
    Dim fieldtype As String
    Dim bIdentity As Boolean
    Dim sClause As String
    Dim sFieldValues As String
    Dim hsPrimaryKeys As New Hashtable
    ' Key parameters wait here so they can be appended after all SET parameters, matching the
    ' placeholder order in "update ... set ... where ...".
    Dim alKeyParams As New ArrayList
    Dim sTable As String = ModularService.GetTableName(_GID)
    Dim dtMain As DataTable
    dtMain = db.GetDataTableSchemaOnly(sTable)

    Dim ucCellVal As iWebControl
    Dim cmd As OleDbCommand = db.GetCommand()
    Dim sSQL As String

    For Each dc As DataColumn In dtMain.Columns
      fieldname = dc.ColumnName
      bIdentity = False
      Dim [ReadOnly] As Boolean = dc.ReadOnly
      Dim isPriKey As Boolean = False
      For Each pk As DataColumn In dtMain.PrimaryKey
        If fieldname = pk.ColumnName Then
          isPriKey = True
          Exit For
        End If
      Next
      ucCellVal = FieldValues.FindControl(fieldname)
      If isPriKey And ucCellVal Is Nothing Then
        dtMain.Dispose()
        db.Disconnect()
        Throw New Exception(fieldname & " is primary key ,but can't be found in page.Please check  whether " & _
                            fieldname & " is added at page.")
      End If
      If Not ucCellVal Is Nothing Then
        ' AutoIncrement non-key columns are never written by this method.
        bIdentity = dc.AutoIncrement
        fieldvalue = ucCellVal.iValue
        ' Defaults for an empty control: nullable numeric columns get DBNull and non-nullable ones
        ' 0, DateTime gets DBNull, and every other type a single space. E.g. an empty nullable
        ' Decimal column is set to NULL.
        If fieldvalue Is Nothing Or fieldvalue = "" Then
          Select Case dc.DataType.ToString
            Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
              If dc.AllowDBNull Then
                fieldvalue = Convert.DBNull
              Else
                fieldvalue = Convert.ToInt32(0)
              End If
            Case "System.DateTime"
              If fieldvalue = "" Then
                fieldvalue = Convert.DBNull
              End If
            Case Else
              fieldvalue = " "
          End Select
        End If
        If Not isPriKey Then
          If Not bIdentity And Not [ReadOnly] Then
            If sFieldValues = "" Then
              sFieldValues = fieldname & "=" + DbSelector.ParameterHead
            Else
              sFieldValues = sFieldValues & "," & fieldname & "=" + DbSelector.ParameterHead
            End If
          End If
        Else
          ' Set before the statement runs, so the control stays read-only even if the update then
          ' fails.
          ucCellVal.ReadOnly = True
          If sClause = "" Then
            sClause = fieldname & "=" + DbSelector.ParameterHead
          Else
            sClause = sClause & " and " & fieldname & "=" + DbSelector.ParameterHead
          End If
        End If
        ' Non-key read-only and auto-increment columns get a parameter object that is never added,
        ' matching their absence from SET.
        Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, fieldvalue)
        If isPriKey Then
          alKeyParams.Add(p)
        ElseIf Not bIdentity And Not [ReadOnly] Then
          cmd.Parameters.Add(p)
        End If
      End If
    Next
    ' Appended last so the key parameters follow the SET parameters, in the same order as their
    ' placeholders.
    For Each kp As OleDbParameter In alKeyParams
      cmd.Parameters.Add(kp)
    Next
    dtMain.Dispose()

    ' E.g. columns Id (key), Name and Qty give update T set Name=P,Qty=P where Id=P, with
    ' parameters Name, Qty, Id in that order, P being DbSelector.ParameterHead.
    sSQL = "update " & sTable & " set " & sFieldValues & " where " & sClause
    Try
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
    Catch ex As OleDbException
      Throw ex
    Finally
      cmd.Dispose()
      db.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' Deletes the row identified by every primary key of the table, taking each key's value from
  ''' FieldValues by column name. A missing or empty value becomes 0 for numeric keys and a single
  ''' space otherwise, so the statement still runs and matches only a row holding that value.
  ''' </summary>
  Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)
    Dim sClause As String
    Dim sTableName As String = ModularService.GetTableName(_GID)
    Dim dt As DataTable
    dt = db.GetDataTableSchemaOnly(sTableName)

    Dim fieldvalue As Object
    Dim cmd As OleDbCommand = db.GetCommand()
    ' Placeholders and parameters are produced together for each key, keeping their order
    ' identical.
    For Each pk As DataColumn In dt.PrimaryKey
      Dim fieldname As String = pk.ColumnName
      If sClause = "" Then
        sClause = fieldname & "=" + DbSelector.ParameterHead
      Else
        sClause = sClause + " and " + fieldname & "=" + DbSelector.ParameterHead
      End If
      ' Item returns Nothing for an absent key, which the next check treats like an empty string.
      fieldvalue = FieldValues.Item(fieldname)
      If fieldvalue Is Nothing Or fieldvalue = "" Then
        Select Case pk.DataType.ToString
          Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
            fieldvalue = 0
          Case Else
            fieldvalue = " "
        End Select
      End If
      Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, fieldvalue)
      cmd.Parameters.Add(p)
    Next
    dt.Dispose()
    Dim sSQL As String
    ' E.g. keys A and B give delete from T where A=P and B=P, with parameters A then B.
    sSQL = "delete from " & sTableName & " where " & sClause
    Try
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
    Catch ex As Exception
      Throw ex
    Finally
      cmd.Dispose()
      ' The provider is disposed after the delete, as in the other statement-running methods.
      db.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' Inserts one row from controls on an iPanel and returns the names and values of the
  ''' non-identity primary keys it inserted. The column rules match the Table-based overload: "idy"
  ''' columns get the NEXTVAL text inline, and other writable columns with a non-empty control get a
  ''' placeholder and a parameter. Unlike that overload, it does not read the generated value back
  ''' or build a literal WHERE clause.
  ''' </summary>
  Public Overrides Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection
    Dim sIdentityField As String
    Dim bIdentity As Boolean
    Dim sfieldsname As String
    Dim svaluename As String
    Dim fieldname As String
    Dim fieldtype As String
    Dim fieldvalue As Object
    Dim o As Object
    Dim [ReadOnly] As Boolean
    Dim nv As New Collections.Specialized.NameValueCollection
    Dim sTable = ModularService.GetTableName(_GID)
    Dim hsPrimaryKeys As New Hashtable
    Dim dt As DataTable
    dt = db.GetDataTableSchemaOnly(sTable)
    Dim cmd As OleDbCommand = db.GetCommand()
    For Each dc As DataColumn In dt.Columns
      fieldname = dc.ColumnName
      Dim isPriKey As Boolean = False
      [ReadOnly] = dc.ReadOnly
      For Each pk As DataColumn In dt.PrimaryKey
        If fieldname = pk.ColumnName Then
          isPriKey = True
          Exit For
        End If
      Next
      Dim iw As iWebControl = FieldValues.FindControl(fieldname)
      If isPriKey And iw Is Nothing Then
        dt.Dispose()
        db.Disconnect()
        Throw New Exception(fieldname & " is primary key ,but can't be found in page.Please check  whether " _
                            & fieldname & " is added at page.")
      End If
      If Not iw Is Nothing Then '说明字段存在
        Try
          fieldtype = ModularService.GetFieldTypeA(_GID, fieldname)
        Catch ex As Exception
          fieldtype = ""
        End Try
        ' The AutoIncrement value is replaced by the check below, so only an "idy" field type
        ' marks a column as identity here.
        bIdentity = dc.AutoIncrement
        If fieldtype = "idy" Then  '单据编号
          o = ModularService.GetDefineDF(_GID, fieldname) & ".NEXTVAL"
          bIdentity = True
        Else
          bIdentity = False
        End If
        If bIdentity Then sIdentityField = fieldname
        If iw.iValue <> "" Then
          If Not fieldtype = "idy" Then o = iw.iValue
          If o Is Nothing Or o = "" Then


            Select Case dc.DataType.ToString
              Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                o = 0
              Case Else
                o = " "
            End Select

          End If
          If Not bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              ' Every non-identity value is bound through a parameter here.
              svaluename = DbSelector.ParameterHead
            Else
              svaluename = svaluename & "," + DbSelector.ParameterHead
            End If
          ElseIf bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              svaluename = o
            Else
              svaluename = svaluename + ("," + o)
            End If
          End If
          ' Key values are returned as strings, e.g. a key Code filled with A01 adds Code=A01 to
          ' nv. Identity keys are left out because their value comes from the database.
          If isPriKey And Not bIdentity Then
            nv.Add(fieldname, CStr(o))
            ' Only keys that actually had a value are made read-only after the insert.
            hsPrimaryKeys(fieldname) = iw
          End If
          If Not fieldtype = "idy" And Not [ReadOnly] Then
            Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, o)
            cmd.Parameters.Add(p)
          End If
        Else
          ' Blank "idy" controls still insert the NEXTVAL text; other blank controls are omitted
          ' from the statement.
          If bIdentity And Not [ReadOnly] Then
            If sfieldsname = "" Then
              sfieldsname = fieldname
            Else
              sfieldsname = sfieldsname & "," & fieldname
            End If
            If svaluename = "" Then
              svaluename = o
            Else
              svaluename = svaluename + ("," + o)
            End If
          End If
        End If
      End If
    Next
    dt.Dispose()
    Dim sSQL As String = "insert into " & sTable & "(" & sfieldsname & ") values (" & svaluename & ")"
    Try
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
      SetReadOnly(hsPrimaryKeys)
    Catch ex As OleDbException
      ' Error code 2627 is reported with the localized RecordExists message instead of the
      ' provider's text; other OleDb errors pass through unchanged.
      If ex.ErrorCode = 2627 Then
        Throw New Exception(Utility.iMessage.GetString("RecordExists"))
      Else
        Throw ex
      End If
    Finally
      cmd.Dispose()
      db.Dispose()
    End Try
    Return nv
  End Function


  ''' <summary>
  ''' Updates one row from iPanel controls with the same SET and WHERE rules and empty-value
  ''' defaults as the Table-based db_Update. It returns each primary key name with its value as a
  ''' string, and key controls become ReadOnly while the clauses are built.
  ''' </summary>
  Public Overrides Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection
    Dim fieldname As String
    Dim fieldvalue As Object
    Dim fieldtype As String
    Dim bIdentity, [ReadOnly] As Boolean
    Dim sClause As String
    Dim sFieldValues As String
    Dim nv As New Collections.Specialized.NameValueCollection
    ' Key parameters are held back and appended after the SET parameters below.
    Dim alKeyParams As New ArrayList
    Dim sTable As String = ModularService.GetTableName(_GID)
    Dim dtMain As DataTable
    dtMain = db.GetDataTableSchemaOnly(sTable)
    Dim ucCellValue As iWebControl
    Dim cmd As OleDbCommand = db.GetCommand()
    Dim sSQL As String

    For Each dc As DataColumn In dtMain.Columns
      fieldname = dc.ColumnName
      bIdentity = False
      [ReadOnly] = dc.ReadOnly
      Dim isPriKey As Boolean = False
      For Each pk As DataColumn In dtMain.PrimaryKey
        If fieldname = pk.ColumnName Then
          isPriKey = True
          Exit For
        End If
      Next

      ucCellValue = FieldValues.FindControl(fieldname)
      If isPriKey And ucCellValue Is Nothing Then
        dtMain.Dispose()
        db.Disconnect()
        Throw New Exception(fieldname & " is primary key ,but can't be found in page.Please check  whether " & _
                            fieldname & " is added at page.")
      End If
      If Not ucCellValue Is Nothing Then
        bIdentity = dc.AutoIncrement
        fieldvalue = ucCellValue.iValue
        If fieldvalue Is Nothing Or fieldvalue = "" Then
          Select Case dc.DataType.ToString
            Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
              If dc.AllowDBNull Then
                fieldvalue = Convert.DBNull
              Else
                fieldvalue = Convert.ToInt32(0)
              End If
            Case "System.DateTime"
              If fieldvalue = "" Then
                fieldvalue = Convert.DBNull
              End If
            Case Else
              fieldvalue = " "
          End Select
        End If
        If Not isPriKey Then
          If Not bIdentity And Not [ReadOnly] Then
            If sFieldValues = "" Then
              sFieldValues = sFieldValues & fieldname & "=" + DbSelector.ParameterHead
            Else
              sFieldValues = sFieldValues & "," & fieldname + "=" + DbSelector.ParameterHead
            End If
          End If
        Else
          If sClause = "" Then
            sClause = sClause & fieldname & "=" + DbSelector.ParameterHead
          Else
            sClause = sClause & " and " & fieldname + "=" + DbSelector.ParameterHead
          End If
          ' Stores the key value after defaulting, e.g. an empty Int32 key that disallows nulls is
          ' returned as "0".
          nv.Add(fieldname, CStr(fieldvalue))
          ucCellValue.ReadOnly = True
        End If
        Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, fieldvalue)
        If isPriKey Then
          alKeyParams.Add(p)
        ElseIf Not bIdentity And Not [ReadOnly] Then
          cmd.Parameters.Add(p)
        End If
      End If
    Next
    ' Keeps parameter order equal to placeholder order: SET columns first, then WHERE keys.
    For Each kp As OleDbParameter In alKeyParams
      cmd.Parameters.Add(kp)
    Next
    dtMain.Dispose()

    sSQL = "update " & sTable & " set " & sFieldValues & " where " & sClause
    Try
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
    Catch ex As OleDbException
      Throw ex
    Finally
      cmd.Dispose()
      db.Dispose()
    End Try
    ' nv holds only key columns and is returned once the update has run.
    Return nv
  End Function

  ''' <summary>
  ''' Loads one row by primary key into the panel's controls. Key values come from _KeyValues, are
  ''' URL-decoded and are bound as parameters. The result array holds those key values at index 0
  ''' and the loaded column values at index 1.
  ''' </summary>
  Public Overrides Function db_Query(ByVal FieldValues As iPanel, ByVal _GID As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As System.Collections.Specialized.NameValueCollection()
    Dim fieldname As String
    Dim fieldvalue As Object
    Dim sClause As String
    Dim nv As New Collections.Specialized.NameValueCollection
    Dim nvData As New Collections.Specialized.NameValueCollection
    Dim sTableName As String = ModularService.GetTableName(_GID)
    Dim ucCellValue As iWebControl
    Dim dtMain As DataTable = db.GetDataTableSchemaOnly(sTableName)

    Dim cmd As OleDbCommand = db.GetCommand()
    Dim arlReadOnlyFields As New ArrayList
    For Each dc As DataColumn In dtMain.Columns
      fieldname = dc.ColumnName
      Dim isPriKey As Boolean = False
      For Each pk As DataColumn In dtMain.PrimaryKey
        If fieldname = pk.ColumnName Then
          isPriKey = True
          Exit For
        End If
      Next
      If isPriKey Then
        ' UrlDecode turns escapes back into characters, e.g. A%2B1 becomes A+1; a key absent from
        ' _KeyValues yields Nothing.
        fieldvalue = System.Web.HttpUtility.UrlDecode(_KeyValues(fieldname))
        If sClause = "" Then
          sClause = sClause & fieldname & "=" + DbSelector.ParameterHead
        Else
          sClause = sClause & " and " & fieldname + "=" + DbSelector.ParameterHead
        End If
        Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, fieldvalue)
        cmd.Parameters.Add(p)
        nvData.Add(fieldname, CStr(fieldvalue))
        ' Only key columns are listed, so only their controls end up read-only after the load.
        arlReadOnlyFields.Add(fieldname)
      End If

    Next
    dtMain.Dispose()
    ' Select * returns every column; controls are matched by the names the reader reports, not by
    ' the schema loop above.
    Dim sSQL As String = "Select * from " & sTableName & " where " & sClause
    Dim dr As IDataReader
    Try
      cmd.CommandText = sSQL
      dr = cmd.ExecuteReader()
      ' If no row matches, the controls keep their values and index 1 of the result is an empty
      ' collection.
      If dr.Read() Then
        Dim iMax As Integer = dr.FieldCount - 1
        For i As Integer = 0 To iMax
          fieldname = dr.GetName(i)
          ucCellValue = FieldValues.FindControl(fieldname)
          If Not ucCellValue Is Nothing Then
            ' DBNull is shown and returned as an empty string.
            If Not IsDBNull(dr(i)) Then
              ucCellValue.iValue = CStr(dr(i))
              nv.Add(fieldname, CStr(dr(i)))
            Else
              ucCellValue.iValue = ""
              nv.Add(fieldname, "")
            End If
            ' Also clears ReadOnly on non-key controls, so a control left read-only by an earlier
            ' call becomes editable again.
            ucCellValue.ReadOnly = arlReadOnlyFields.Contains(fieldname)
          End If
        Next
      End If
      ' Upper bound 2 gives a three-slot array; the third slot stays Nothing.
      Dim NVCA(2) As Collections.Specialized.NameValueCollection
      NVCA(0) = New Collections.Specialized.NameValueCollection
      ' The freshly created collection is replaced at once, so callers receive nvData and nv
      ' themselves.
      NVCA(0) = nvData
      NVCA(1) = New Collections.Specialized.NameValueCollection
      NVCA(1) = nv
      Return NVCA
    Catch ex As Exception
      Throw ex
    Finally
      ' dr stays Nothing if ExecuteReader throws, hence the check before closing.
      If dr IsNot Nothing Then dr.Close()
      cmd.Dispose()
      db.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Deletes the row whose primary keys match the iPanel's controls; every key must have a control,
  ''' or the call throws before any SQL runs. Empty key values fall back to 0 or a single space, as
  ''' in the collection-based db_Delete.
  ''' </summary>
  Public Overrides Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)
    Dim sClause As String
    Dim fieldname As String
    Dim sTableName As String = ModularService.GetTableName(_GID)
    Dim dt As DataTable = db.GetDataTableSchemaOnly(sTableName)

    Dim fieldvalue As Object
    Dim cmd As OleDbCommand = db.GetCommand()
    For Each pk As DataColumn In dt.PrimaryKey
      fieldname = pk.ColumnName
      Dim uc As iWebControl = FieldValues.FindControl(fieldname)
      If uc Is Nothing Then
        Throw New Exception(fieldname + " is primary key ,but can't be found in page.Please check  whether " _
                            + fieldname + " is added at page.")
      End If
      If sClause = "" Then
        sClause = fieldname & "=" + DbSelector.ParameterHead
      Else
        sClause = sClause & " and " & fieldname & "=" + DbSelector.ParameterHead
      End If
      fieldvalue = uc.iValue
      If fieldvalue Is Nothing Or fieldvalue = "" Then
        Select Case pk.DataType.ToString
          Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
            fieldvalue = 0
          Case Else
            fieldvalue = " "
        End Select
      End If
      Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & fieldname, fieldvalue)
      cmd.Parameters.Add(p)
    Next
    dt.Dispose()
    Dim sSQL As String
    Try
      ' E.g. keys A and B give delete from T where A=P and B=P, with parameters A then B.
      sSQL = "delete from " & sTableName & " where " & sClause
      cmd.CommandText = sSQL
      cmd.ExecuteNonQuery()
    Catch ex As Exception
      Throw ex
    Finally
      cmd.Dispose()
      db.Dispose()
    End Try
  End Sub

  ''' <summary>
  ''' Inserts one row from a name/value collection, using every schema column whose name matches a
  ''' key, ignoring case, and that is neither read-only nor auto-increment. Values for numeric
  ''' columns are converted from strings; other columns receive the string as given. With a caller's
  ''' command, that command and its connection are used and only its parameters are cleared
  ''' afterwards; otherwise a new command on db's connection is created and disposed. Returns True
  ''' whenever no exception escapes.
  ''' </summary>
  Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    Dim dt As DataTable = db.GetDataTableSchemaOnly(TableName)
    Dim fieldvalue As Object
    Dim [ReadOnly], AutoIncrement As Boolean
    Dim cmd As IDbCommand
    cmd = _dbCommand
    ' A command of our own is bound to db's connection, which is opened below only if it is
    ' closed.
    If cmd Is Nothing Then
      cmd = db.GetCommand()
      cmd.Connection = db.GetConnection()
    End If
    Dim bFind As Boolean = False
    Dim bIsPrimaryKey As Boolean = False
    Dim sqlClause, sqlValue, sql, strField As String
    strField = ""
    For Each dc As DataColumn In dt.Columns
      bFind = False
      bIsPrimaryKey = False
      [ReadOnly] = dc.ReadOnly
      AutoIncrement = dc.AutoIncrement
      If AutoIncrement Then
        strField = dc.ColumnName
      End If
      ' Compares with LCase on both sides, so ORDERNO and OrderNo select the same column.
      For Each s As String In FieldsAndValues.AllKeys
        If LCase(s) = LCase(dc.ColumnName) Then
          bFind = True
          Exit For
        End If
      Next
      ' Auto-increment columns are skipped, leaving their values to the database.
      If bFind And [ReadOnly] = False And AutoIncrement = False Then
        If Not bIsPrimaryKey Then
          For Each pk As DataColumn In dt.PrimaryKey
            If pk.ColumnName.ToUpper = dc.ColumnName.ToUpper Then
              bIsPrimaryKey = True
              Exit For
            End If
          Next
          If sqlClause = "" Then
            sqlClause = sqlClause + dc.ColumnName
          Else
            sqlClause = sqlClause + "," + dc.ColumnName
          End If
          If sqlValue = "" Then
            sqlValue = sqlValue + DbSelector.ParameterHead
          Else
            sqlValue = sqlValue + "," + DbSelector.ParameterHead
          End If
          ' The value is then read with the schema's spelling of the name, so the lookup depends
          ' on the collection's own key comparison.
          fieldvalue = FieldsAndValues.Item(dc.ColumnName)
          ' Blank values become Int32 0; otherwise decimal and floating columns use ToDecimal and
          ' integer columns ToInt64. E.g. "7" for an Int16 column is bound as Int64 7, while "abc"
          ' throws before any SQL runs.
          Select Case dc.DataType.ToString
            Case "System.Decimal", "System.Double", "System.Single"
              If fieldvalue = "" Then
                fieldvalue = Convert.ToInt32(0)
              Else
                fieldvalue = Convert.ToDecimal(fieldvalue)
              End If
            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
              If fieldvalue = "" Then
                fieldvalue = Convert.ToInt32(0)
              Else
                fieldvalue = Convert.ToInt64(fieldvalue)
              End If
          End Select
          Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & dc.ColumnName, fieldvalue)
          cmd.Parameters.Add(p)
        End If
      End If
    Next
    dt.Dispose()
    sql = "insert into " & TableName & "(" & sqlClause & ") values (" & sqlValue & ")"
    Try
      ' Opens the connection only when it is closed, so a caller's already-open connection is
      ' reused as it is.
      If cmd.Connection.State = ConnectionState.Closed Then cmd.Connection.Open()
      cmd.CommandText = sql
      cmd.ExecuteNonQuery()
    Catch ex As SqlClient.SqlException
      ' Number 2627 is mapped to the RecordExists message and other SqlException errors are
      ' rethrown; other exception types are not caught here.
      If ex.Number = 2627 Then
        Throw New Exception(Utility.iMessage.GetString("RecordExists"))
      Else
        Throw ex
      End If
    Finally
      If _dbCommand Is Nothing Then
        cmd.Dispose()
      Else
        cmd.Parameters.Clear()
      End If
      ' Disconnect runs even when the caller supplied the command.
      db.Disconnect()
      FieldsAndValues = Nothing
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Updates one row from a name/value collection. Keys that name primary key columns form the
  ''' WHERE clause, and other matching writable columns form SET. When no SET column is found, the
  ''' statement is skipped and True is still returned.
  ''' </summary>
  Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    Dim dt As DataTable = db.GetDataTableSchemaOnly(TableName)
    Dim fieldvalue As Object
    Dim [ReadOnly], AutoIncrement, bFind, bIsPrimaryKey As Boolean
    Dim sqlClause, sqlValue, sqlWhere, sql, strField As String
    Dim alKeyParams As New ArrayList
    ' Records whether the command is ours before dbCommand is reassigned just below, after which
    ' that can no longer be told.
    Dim bOwnCommand As Boolean = dbCommand Is Nothing
    If dbCommand Is Nothing Then
      dbCommand = db.GetCommand()
      dbCommand.Connection = db.GetConnection()
    End If

    bFind = False
    bIsPrimaryKey = False
    sqlClause = ""
    sqlValue = ""
    strField = ""
    sqlWhere = ""

    For Each dc As DataColumn In dt.Columns

      bFind = False
      bIsPrimaryKey = False
      [ReadOnly] = dc.ReadOnly
      AutoIncrement = dc.AutoIncrement
      If AutoIncrement Then
        strField = dc.ColumnName
      End If

      For Each s As String In FieldsAndValues.AllKeys
        If LCase(s) = LCase(dc.ColumnName) Then
          bFind = True
          Exit For
        End If
      Next
      If bFind Then
        For Each pk As DataColumn In dt.PrimaryKey
          If pk.ColumnName.ToUpper = dc.ColumnName.ToUpper Then
            bIsPrimaryKey = True
            Exit For
          End If
        Next
        ' And binds tighter than Or, so this reads as bIsPrimaryKey Or (Not ReadOnly And Not
        ' AutoIncrement). An auto-increment key such as Id is accepted for WHERE, while an
        ' auto-increment non-key column is dropped.
        If bIsPrimaryKey Or Not [ReadOnly] And Not AutoIncrement Then
          If bIsPrimaryKey Then
            If sqlWhere = "" Then
              sqlWhere = sqlWhere + dc.ColumnName + "=" + DbSelector.ParameterHead
            Else
              sqlWhere = sqlWhere + " and " + dc.ColumnName + "=" + DbSelector.ParameterHead
            End If
          Else
            If Not [ReadOnly] And Not AutoIncrement Then
              If sqlClause = "" Then
                sqlClause = sqlClause + dc.ColumnName + "=" + DbSelector.ParameterHead
              Else
                sqlClause = sqlClause + "," + dc.ColumnName + "=" + DbSelector.ParameterHead
              End If
            End If
          End If
          fieldvalue = FieldsAndValues.Item(dc.ColumnName)
          ' The conversions match NV_Insert, except that blank numeric values become DBNull when
          ' the column allows nulls, and blank DateTime values become DBNull.
          Select Case dc.DataType.ToString
            Case "System.Decimal", "System.Double", "System.Single"
              If fieldvalue = "" Then
                If dc.AllowDBNull Then
                  fieldvalue = Convert.DBNull
                Else
                  fieldvalue = Convert.ToInt32(0)
                End If
              Else
                fieldvalue = Convert.ToDecimal(fieldvalue)
              End If
            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
              If fieldvalue = "" Then
                If dc.AllowDBNull Then
                  fieldvalue = Convert.DBNull
                Else
                  fieldvalue = Convert.ToInt32(0)
                End If
              Else
                fieldvalue = Convert.ToInt64(fieldvalue)
              End If
            Case "System.DateTime"
              If fieldvalue = "" Then
                fieldvalue = Convert.DBNull
              End If
          End Select
          Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & dc.ColumnName, fieldvalue)
          ' Key parameters are collected separately and appended after the SET parameters.
          If bIsPrimaryKey Then
            alKeyParams.Add(p)
          Else
            dbCommand.Parameters.Add(p)
          End If
        End If
      End If

    Next
    For Each kp As OleDbParameter In alKeyParams
      dbCommand.Parameters.Add(kp)
    Next
    dt.Dispose()
    ' E.g. {Id=5, Name=X} with Id as the key gives update T set Name=P where Id=P, with parameters
    ' Name then Id (Id bound as Int64 5).
    sql = "update " & TableName & " set " & sqlClause & " where " & sqlWhere
    Try
      If dbCommand.Connection.State = ConnectionState.Closed Then dbCommand.Connection.Open()
      ' Skipping an empty SET list avoids sending "update T set  where ...".
      If Not Trim(sqlClause) = "" Then
        dbCommand.CommandText = sql
        dbCommand.ExecuteNonQuery()
      End If
    Catch ex As SqlClient.SqlException
      If ex.Number = 2627 Then
        Throw New Exception(Utility.iMessage.GetString("RecordExists"))
      Else
        Throw ex
      End If
    Finally
      ' A command supplied by the caller is not disposed, only its parameters are cleared.
      If bOwnCommand Then
        dbCommand.Dispose()
      Else
        dbCommand.Parameters.Clear()
      End If
      db.Disconnect()
      FieldsAndValues = Nothing

    End Try
    Return True
  End Function


  ''' <summary>
  ''' Updates rows matched by WhereKeysAndValues, whose keys may name any column of the table, not
  ''' only primary keys. Every matching writable column in FieldsAndValues goes to SET with the same
  ''' conversions as the other NV_Update. WHERE values are bound as the strings given, without type
  ''' conversion.
  ''' </summary>
  Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    Dim dt As DataTable = db.GetDataTableSchemaOnly(TableName)
    Dim fieldvalue As Object
    Dim [ReadOnly], AutoIncrement, bFind, bIsPrimaryKey As Boolean
    Dim sqlClause, sqlValue, sqlWhere, sql, strField As String
    Dim cmd As IDbCommand
    cmd = _dbCommand
    If cmd Is Nothing Then
      cmd = db.GetCommand()
      cmd.Connection = db.GetConnection()
    End If

    bFind = False
    bIsPrimaryKey = False
    sqlClause = ""
    sqlValue = ""
    strField = ""
    sqlWhere = ""
    Dim alWhereParams As New ArrayList
    ' Keys that are not columns of the table are ignored.
    For Each s As String In WhereKeysAndValues.AllKeys
      If dt.Columns.IndexOf(s) > -1 Then
        If Not sqlWhere = "" Then
          sqlWhere = sqlWhere & " and "
        End If
        sqlWhere = sqlWhere + s + "=" + DbSelector.ParameterHead
        ' WHERE parameters are created first but kept aside, then appended after the SET
        ' parameters to follow placeholder order.
        Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & s, WhereKeysAndValues(s))
        alWhereParams.Add(p)
      End If
    Next

    For Each dc As DataColumn In dt.Columns
      bFind = False
      bIsPrimaryKey = False
      [ReadOnly] = dc.ReadOnly
      AutoIncrement = dc.AutoIncrement
      If AutoIncrement Then
        strField = dc.ColumnName
      End If

      For Each s As String In FieldsAndValues.AllKeys
        If LCase(s) = LCase(dc.ColumnName) Then
          bFind = True
          Exit For
        End If
      Next
      ' Primary keys named in FieldsAndValues are treated like any other writable column here, so
      ' this overload can change them.
      If bFind And Not [ReadOnly] And Not AutoIncrement Then
        If sqlClause = "" Then
          sqlClause = sqlClause + dc.ColumnName + "=" + DbSelector.ParameterHead
        Else
          sqlClause = sqlClause + "," + dc.ColumnName + "=" + DbSelector.ParameterHead
        End If
        fieldvalue = FieldsAndValues.Item(dc.ColumnName)
        Select Case dc.DataType.ToString
          Case "System.Decimal", "System.Double", "System.Single"
            If fieldvalue = "" Then
              If dc.AllowDBNull Then
                fieldvalue = Convert.DBNull
              Else
                fieldvalue = Convert.ToInt32(0)
              End If
            Else
              fieldvalue = Convert.ToDecimal(fieldvalue)
            End If
          Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
            If fieldvalue = "" Then
              If dc.AllowDBNull Then
                fieldvalue = Convert.DBNull
              Else
                fieldvalue = Convert.ToInt32(0)
              End If
            Else
              fieldvalue = Convert.ToInt64(fieldvalue)
            End If
          Case "System.DateTime"
            If fieldvalue = "" Then
              fieldvalue = Convert.DBNull
            End If
        End Select
        Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & dc.ColumnName, fieldvalue)
        cmd.Parameters.Add(p)
      End If
    Next
    ' Order is SET parameters, then WHERE parameters, e.g. set Qty=P where Code=P binds Qty then
    ' Code.
    For Each wp As OleDbParameter In alWhereParams
      cmd.Parameters.Add(wp)
    Next
    dt.Dispose()
    sql = "update " & TableName & " set " & sqlClause & " where " & sqlWhere
    Try
      If cmd.Connection.State = ConnectionState.Closed Then cmd.Connection.Open()
      ' Nothing runs when no SET column matched; True is returned either way.
      If Not Trim(sqlClause) = "" Then
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
      End If
    Catch ex As SqlClient.SqlException
      If ex.Number = 2627 Then
        Throw New Exception(Utility.iMessage.GetString("RecordExists"))
      Else
        Throw ex
      End If
    Finally
      If _dbCommand Is Nothing Then
        cmd.Dispose()
      Else
        cmd.Parameters.Clear()
      End If
      db.Disconnect()
      FieldsAndValues = Nothing
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Saves every row of a DataTable in one transaction by deleting any row with the same primary
  ''' key and then inserting the row. The target is _TableName, or the DataTable's own TableName
  ''' when that is empty. Only columns present in both the input and the database schema are used.
  ''' Any failure rolls back the whole batch and is rethrown as a plain Exception carrying only the
  ''' message.
  ''' </summary>
  Public Overrides Function DB_SaveDataTable(ByVal FieldValues As DataTable, Optional ByVal _TableName As String = "") As String
    Dim TempDT As New DataTable()
    ' Works on a copy, so the AcceptChanges call below leaves the caller's table untouched.
    TempDT = FieldValues.Copy()

    Dim sTableName As String
    If _TableName = "" Then
      sTableName = TempDT.TableName
    Else
      sTableName = _TableName
    End If
    Dim TempDT2 As New DataTable()
    Dim DT As DataTable
    DT = db.GetDataTableSchemaOnly(sTableName)
    TempDT2 = DT.Copy()
    Dim col As DataColumn
    ' Loops over the untouched schema table while removing from its copy, so the collection being
    ' iterated is never modified.
    For Each col In DT.Columns
      If TempDT.Columns.IndexOf(col.ColumnName) < 0 Then
        TempDT2.Columns.Remove(col.ColumnName)
      End If
    Next
    ' AcceptChanges drops rows marked Deleted and makes the rest unchanged, so every remaining row
    ' is written whatever its earlier state.
    TempDT.AcceptChanges()

    TempDT2.AcceptChanges()
    DT.Dispose()

    Dim sqlcmd As IDbCommand = db.GetCommand()
    ' The connection is opened before BeginTransaction, which needs an open connection; the result
    ' is assigned to an OleDbTransaction.
    db.GetConnection().Open()
    sqlcmd.Connection = db.GetConnection()
    Dim tran As System.Data.OleDb.OleDbTransaction
    tran = db.GetConnection().BeginTransaction()
    sqlcmd.Transaction = tran
    Dim SQLSTR, SQL As String
    Dim DR As DataRow
    Dim sDataType, IdentityField, DefaultField, WHEREFSTR As String
    Dim DC As DataColumn
    Dim s As Object
    WHEREFSTR = ""
    Try
      For Each DR In TempDT.Rows
        IdentityField = ""
        ' Parameters are cleared for each row because the same command is reused for every row.
        sqlcmd.Parameters.Clear()
        ' Counts the key parameters placed at the front of the list, matching the delete's
        ' placeholders, which come before the insert's.
        Dim iKeyCount As Integer = 0
        SQL = ""
        SQLSTR = ""
        WHEREFSTR = " Where "
        Dim Modify As Boolean = False
        Dim [ReadOnly] As Boolean = False
        Dim Auto As Boolean = False
        For Each DC In TempDT2.Columns
          Modify = False
          [ReadOnly] = False
          Auto = False
          sDataType = DC.ColumnName
          [ReadOnly] = DC.ReadOnly
          Auto = DC.AutoIncrement
          If Auto Then IdentityField = sDataType
          For Each DCP As DataColumn In TempDT2.PrimaryKey
            If sDataType.ToLower = DCP.ColumnName.ToLower Then
              Modify = True
              ' E.g. keys A and B build " Where A=P and B=P and "; the trailing "and " is trimmed
              ' after the loop.
              WHEREFSTR = WHEREFSTR + sDataType + "=" + DbSelector.ParameterHead + " and "
              Exit For
            End If
          Next
          If Not [ReadOnly] And Not Auto Then
            If SQL = "" Then
              SQL = sDataType
            Else
              SQL = SQL + "," + sDataType
            End If

            If SQLSTR = "" Then
              SQLSTR = DbSelector.ParameterHead
            Else
              SQLSTR = SQLSTR + "," + DbSelector.ParameterHead
            End If
            ' Numeric columns go through IsNumeric, so any non-numeric value, DBNull included, is
            ' bound as 0; other columns are bound as stored in the row.
            s = DR.Item(sDataType)
            Select Case DC.DataType.ToString
              Case "System.Decimal", "System.Double", "System.Single"
                If Not IsNumeric(s) Then
                  s = Convert.ToInt32(0)
                Else
                  s = Convert.ToDecimal(s)
                End If
              Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                If Not IsNumeric(s) Then
                  s = Convert.ToInt32(0)
                Else
                  s = Convert.ToInt64(s)
                End If
            End Select
            Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & sDataType, s)
            sqlcmd.Parameters.Add(p)
            If Modify Then
              ' A key column that is also inserted needs two parameters: the copy at the front
              ' serves the delete and the appended one serves the insert. E.g. key Id then Name
              ' yields [Id, Id, Name] for "Delete ... Id=P ;insert ...(Id,Name) values (P,P)".
              sqlcmd.Parameters.Insert(iKeyCount, New OleDbParameter(DbSelector.ParameterHead & sDataType, s))
              iKeyCount += 1
            End If

          Else
            ' Read-only or auto-increment keys are used only by the delete and are left out of the
            ' insert.
            If Modify Then
              s = DR.Item(sDataType)
              Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & sDataType, s)
              sqlcmd.Parameters.Insert(iKeyCount, p)
              iKeyCount += 1
            End If
          End If
        Next
        If Not WHEREFSTR = " Where " Then
          ' Removing four characters drops the final "and " and leaves a space, e.g. "Delete From
          ' T Where A=P and B=P ;".
          WHEREFSTR = Left(WHEREFSTR, Len(WHEREFSTR) - 4)
          WHEREFSTR = "Delete From " + sTableName + WHEREFSTR + ";"
        Else
          ' Without primary keys, rows are inserted with no prior delete.
          WHEREFSTR = ""
        End If

        ' Both statements go in one command text separated by a semicolon, so this relies on the
        ' provider accepting two statements in one command.
        SQLSTR = WHEREFSTR & "insert into " & sTableName & "(" & SQL & ") values (" & SQLSTR & ")"
        Try
          sqlcmd.CommandText = SQLSTR
          sqlcmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
          ' Number 2627 becomes a message naming the table; other SqlException errors carry the
          ' SQL text and message, and the outer Catch keeps only that message.
          If ex.Number = 2627 Then
            Throw New Exception("TableName:" + sTableName + "      Record has already Existed")
          Else
            Throw New Exception("Sql:" + SQLSTR + "<br />Err:" + ex.Message)
          End If
        End Try
      Next
      ' Commit happens only after every row has succeeded.
      tran.Commit()
    Catch ex As Exception
      ' Rolls back all rows already written in this call.
      tran.Rollback()
      Throw New Exception(ex.Message)
    Finally
      sqlcmd.Dispose()
      TempDT.Dispose()
      TempDT2.Dispose()
      db.Disconnect()

    End Try
    Return ""
  End Function
  ''' <summary>
  ''' Runs the same delete-then-insert for each row as the other overload, but on a caller's command
  ''' when one is given. It starts no transaction and never commits or rolls back, so all-or-nothing
  ''' behaviour depends on a transaction the caller has set on that command. Without a command, a
  ''' new one on db's connection is used, and nothing here undoes rows already written if a later
  ''' row fails.
  ''' </summary>
  Public Overrides Function DB_SaveDataTable(ByVal FieldValues As DataTable, ByVal _dbCommand As IDbCommand, Optional ByVal _TableName As String = "") As String
    Dim TempDT As New DataTable()
    TempDT = FieldValues.Copy()

    Dim sTableName As String
    If _TableName = "" Then
      sTableName = TempDT.TableName
    Else
      sTableName = _TableName
    End If
    Dim TempDT2 As New DataTable()
    Dim DT As DataTable
    DT = db.GetDataTableSchemaOnly(sTableName)
    TempDT2 = DT.Copy()
    Dim col As DataColumn
    For Each col In DT.Columns
      If TempDT.Columns.IndexOf(col.ColumnName) < 0 Then
        TempDT2.Columns.Remove(col.ColumnName)
      End If
    Next
    TempDT.AcceptChanges()

    TempDT2.AcceptChanges()
    DT.Dispose()
    Dim sqlcmd As IDbCommand
    sqlcmd = _dbCommand
    If sqlcmd Is Nothing Then
      sqlcmd = db.GetCommand()
      sqlcmd.Connection = db.GetConnection()
    End If
    ' Opens the connection only when it is closed, leaving a caller's open connection and its
    ' transaction as they are.
    If sqlcmd.Connection.State = ConnectionState.Closed Then sqlcmd.Connection.Open()
    Dim SQL, SQLSTR, IdentityField, WHEREFSTR As String
    Dim DR As DataRow
    Dim sDataType As String
    Dim DC As DataColumn
    Dim s As Object
    WHEREFSTR = ""
    Try
      For Each DR In TempDT.Rows
        IdentityField = ""
        ' Same parameter layout as the other overload: key copies for the delete at the front,
        ' insert values after them.
        sqlcmd.Parameters.Clear()
        Dim iKeyCount As Integer = 0
        SQL = ""
        SQLSTR = ""
        WHEREFSTR = " Where "
        Dim Modify As Boolean = False
        Dim [ReadOnly] As Boolean = False
        Dim Auto As Boolean = False
        For Each DC In TempDT2.Columns
          Modify = False
          [ReadOnly] = False
          Auto = False
          sDataType = DC.ColumnName
          [ReadOnly] = DC.ReadOnly
          Auto = DC.AutoIncrement
          If Auto Then IdentityField = sDataType
          For Each DCP As DataColumn In TempDT2.PrimaryKey
            If sDataType.ToLower = DCP.ColumnName.ToLower Then
              Modify = True
              WHEREFSTR = WHEREFSTR + sDataType + "=" + DbSelector.ParameterHead + " and "
              Exit For
            End If
          Next
          If Not [ReadOnly] And Not Auto Then
            If SQL = "" Then
              SQL = sDataType
            Else
              SQL = SQL + "," + sDataType
            End If

            If SQLSTR = "" Then
              SQLSTR = DbSelector.ParameterHead
            Else
              SQLSTR = SQLSTR + "," + DbSelector.ParameterHead
            End If
            s = DR.Item(sDataType)
            Select Case DC.DataType.ToString
              Case "System.Decimal", "System.Double", "System.Single"
                If Not IsNumeric(s) Then
                  s = Convert.ToInt32(0)
                Else
                  s = Convert.ToDecimal(s)
                End If
              Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                If Not IsNumeric(s) Then
                  s = Convert.ToInt32(0)
                Else
                  s = Convert.ToInt64(s)
                End If
            End Select
            Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & sDataType, s)
            sqlcmd.Parameters.Add(p)
            If Modify Then
              sqlcmd.Parameters.Insert(iKeyCount, New OleDbParameter(DbSelector.ParameterHead & sDataType, s))
              iKeyCount += 1
            End If
          Else
            If Modify Then
              s = DR.Item(sDataType)
              Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & sDataType, s)
              sqlcmd.Parameters.Insert(iKeyCount, p)
              iKeyCount += 1
            End If
          End If
        Next
        If Not WHEREFSTR = " Where " Then
          WHEREFSTR = Left(WHEREFSTR, Len(WHEREFSTR) - 4)
          WHEREFSTR = "Delete From " + sTableName + WHEREFSTR + ";"
        Else
          WHEREFSTR = ""
        End If

        ' SQL is reused for the full batch text, replacing the column list it held.
        SQL = WHEREFSTR & "insert into " & sTableName & "(" & SQL & ") values (" & SQLSTR & ")"
        Try
          sqlcmd.CommandText = SQL
          sqlcmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
          If ex.Number = 2627 Then
            Throw New Exception("TableName:" + sTableName + "      Record has already Existed")
          Else
            Throw New Exception("Sql:" + SQL + "<br />Err:" + ex.Message)
          End If
        End Try
      Next
    Catch ex As Exception
      ' The original exception type is lost; only the message is kept.
      Throw New Exception(ex.Message)
    Finally
      If _dbCommand Is Nothing Then
        sqlcmd.Dispose()
      Else
        ' Only the caller's command has its parameters cleared; the command itself stays usable.
        _dbCommand.Parameters.Clear()
      End If
      TempDT.Dispose()
      TempDT2.Dispose()

      db.Disconnect()

    End Try
    Return ""
  End Function

  ''' <summary>
  ''' Deletes rows matching the collection keys that name primary key columns, ignoring case; other
  ''' keys are ignored. Returns False without running SQL when no key matched a primary key, and
  ''' True after a delete runs.
  ''' </summary>
  Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    Dim dt As DataTable = db.GetDataTableSchemaOnly(TableName)
    Dim sWhere As String
    Dim sql As String
    Dim objValue As Object
    Dim bFind As Boolean
    Dim cmd As IDbCommand
    cmd = _dbCommand
    If cmd Is Nothing Then
      cmd = db.GetCommand()
      cmd.Connection = db.GetConnection()
    End If

    sWhere = ""
    For Each s As String In WhereKeysAndValues.AllKeys
      bFind = False
      ' A key matching no primary key column adds nothing, so a collection of only non-key fields
      ' deletes nothing.
      For Each dc As DataColumn In dt.PrimaryKey
        If LCase(s) = LCase(dc.ColumnName) Then
          bFind = True
          If Not sWhere = "" Then
            sWhere = sWhere + " and "
          End If
          ' The WHERE text uses the caller's spelling s, while the parameter name and value lookup
          ' use the schema's spelling.
          sWhere = sWhere + s + "=" + DbSelector.ParameterHead
          objValue = WhereKeysAndValues.Item(dc.ColumnName)
          ' Blank numeric values become 0; others go through ToDecimal or ToInt64, e.g. "12" for
          ' an Int32 key is bound as Int64 12.
          Select Case dc.DataType.ToString
            Case "System.Decimal", "System.Double", "System.Single"
              If objValue = "" Then
                objValue = Convert.ToInt32(0)
              Else
                objValue = Convert.ToDecimal(objValue)
              End If
            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
              If objValue = "" Then
                objValue = Convert.ToInt32(0)
              Else
                objValue = Convert.ToInt64(objValue)
              End If
          End Select
          Dim p As OleDbParameter = New OleDbParameter(DbSelector.ParameterHead & dc.ColumnName, objValue)
          cmd.Parameters.Add(p)
          Exit For
        End If

      Next
    Next
    dt.Dispose()
    WhereKeysAndValues = Nothing
    If Not sWhere = "" Then
      sql = "delete from " & TableName & " Where " & sWhere
      Try
        If cmd.Connection.State = ConnectionState.Closed Then cmd.Connection.Open()
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
      Catch ex As SqlClient.SqlException
        If ex.Number = 2627 Then
          Throw New Exception(Utility.iMessage.GetString("RecordExists"))
        Else
          Throw New Exception("Sql:" + sql + "<br />Err:" + ex.Message)
        End If

      Finally
        If _dbCommand Is Nothing Then
          cmd.Dispose()
        Else
          cmd.Parameters.Clear()
        End If

        db.Disconnect()
      End Try
      Return True
    Else
      ' Cleanup is repeated here because the Try/Finally above only covers the branch that runs
      ' SQL.
      If _dbCommand Is Nothing Then
        cmd.Dispose()
      Else
        cmd.Parameters.Clear()
      End If

      db.Disconnect()
      Return False
    End If
  End Function
  ''' <summary>
  ''' Only records that disposal happened; the provider itself is released by the public Dispose.
  ''' </summary>
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then

      End If
      Me.disposedValue = True
    End If
  End Sub


  ''' <summary>
  ''' Disconnects and disposes db after marking the object disposed; these calls run again on repeat
  ''' calls, since only Dispose(Boolean) checks disposedValue.
  ''' </summary>
  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    db.Disconnect()
    db.Dispose()
    System.GC.SuppressFinalize(Me)
  End Sub
#Region "   数据库底层函数(单笔)   "

#Region "    带GID"
  ''' <summary>
  ''' Calls DB_Behavior with "bd" before and "ad" after the plain NV_Delete, on the same command and
  ''' collection. If the delete throws, the after call is skipped; the plain call's result is
  ''' returned unchanged.
  ''' </summary>
  Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "bd")
    ' The plain NV_Delete sets its own ByVal parameter to Nothing, which leaves this variable
    ' intact, so the after call still receives the collection.
    Dim bResult As Boolean = NV_Delete(WhereKeysAndValues, TableName, dbCommand)
    DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "ad")
    Return bResult
  End Function

  ''' <summary>
  ''' Same wrapping with "bi" and "ai" around the plain NV_Insert; an exception from the insert
  ''' skips the after call.
  ''' </summary>
  Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    DB_Behavior(dbCommand, FieldsAndValues, _GID, "bi")
    Dim bResult As Boolean = NV_Insert(FieldsAndValues, TableName, dbCommand)
    DB_Behavior(dbCommand, FieldsAndValues, _GID, "ai")
    Return bResult
  End Function

  ''' <summary>
  ''' Same wrapping with "bu" and "au" around the single-collection NV_Update, which takes its WHERE
  ''' from the key columns present in FieldsAndValues.
  ''' </summary>
  Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
    DB_Behavior(dbCommand, FieldsAndValues, _GID, "bu")
    Dim bResult As Boolean = NV_Update(FieldsAndValues, TableName, dbCommand)
    DB_Behavior(dbCommand, FieldsAndValues, _GID, "au")
    Return bResult
  End Function
#End Region

#End Region
End Class
End Namespace
