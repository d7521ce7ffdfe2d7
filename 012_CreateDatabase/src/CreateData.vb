' Runs during setup as an installer class. Install reads the server, database, login and type
' parameters from the setup package, then connects to SQL Server or Oracle. On SQL Server it can
' create the database first. It then runs a script file batch by batch and deletes the script
' folder. The AfterInstall handler then writes a matching connection string and database type into
' web.config. GetPath gives the folder prefix for every file it touches, and WriteLog adds
' timestamped entries to one fixed log file, which AfterInstall starts fresh.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
''' <summary>
''' RunInstaller(True) lets installer tools and setup custom actions find this class and call its
''' Install override.
''' </summary>
<RunInstaller(True)> Public Class CreateData
    Inherits System.Configuration.Install.Installer
    ''' <summary>
    ''' Each WriteLog call reopens and closes this field, so no stream stays open between calls.
    ''' </summary>
    Private logStream As FileStream
#Region "  创建数据库  "
    Public Sub New()
        '创建默认实例
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The base Install runs first. Server, user and database name are then required, but PWD may
    ''' be empty.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        MyBase.Install(stateSaver)
        Dim servername, dbname, uid, pwd, iscreatedb, dbtype, isCreateTimerTable, tSQLstr As String
        '安装包提供的参数
        servername = Context.Parameters("SERVERNAME")
        dbname = Context.Parameters("DBNAME")
        uid = Context.Parameters("UID")
        pwd = Context.Parameters("PWD")
        iscreatedb = Context.Parameters("IsCreateDataBase")
        dbtype = Context.Parameters("DBTYPE")
        isCreateTimerTable = "1"
        ' In VB a missing parameter (Nothing) compares equal to "", so an absent value also stops
        ' setup here.
        If servername = "" Then
            WriteLog("没有输入数据库所在服务器名称，无法连接服务器，请重新启动安装程序！")
            Throw New InstallException("您没有输入数据库所在服务器名称，无法连接服务器，请重新启动安装程序！")
        End If
        If uid = "" Then
            WriteLog("没有输入数据库登录用户名，无法连接数据库，请重新启动安装程序！")
            Throw New InstallException("没有输入数据库登录用户名，无法连接数据库，请重新启动安装程序！")
        End If
        If dbname = "" Then
            WriteLog("没有输入数据库名称，无法连接数据库，请重新启动安装程序！")
            Throw New InstallException("没有输入数据库名称，无法连接数据库，请重新启动安装程序！")
        End If
        Dim myConn As SqlConnection
        Dim myCmd As SqlCommand
        ' Only "1" selects SQL Server. Any other value, including a missing DBTYPE, takes the
        ' Oracle branch.
        If dbtype = "1" Then
            '建立SQL连接字符串
            myConn = New SqlConnection()
            myConn.ConnectionString = "server=" + servername + ";database=master;uid=" + uid + ";pwd=" + pwd + ";"
            '''创建数据库
            If iscreatedb = "1" Then
                Try
                    ' Each ] in the name is doubled so the name stays inside the brackets, e.g.
                    ' a]b becomes [a]]b]. ExecuteSQL turns its own SqlExceptions into
                    ' InstallException, so those reach the general handler below.
                    ExecuteSQL(myConn, "master", "Create Database [" + Replace(dbname, "]", "]]") + "]")
                Catch ex As SqlException
                    WriteLog("创建数据库失败，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message)
                    Throw New InstallException("创建数据库失败，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message)
                Catch ex As Exception
                    WriteLog("安装过程出现错误，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
                    Throw New InstallException("安装过程出现错误，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
                End Try
                WriteLog("创建数据库成功")
            Else
                ' Without creation the database must already exist. If it does not, the script
                ' loop reports this through error 911.
                WriteLog(dbname + "数据库已存在，没有创建新的数据库。")
            End If
            ''创建数据库档案
            myCmd = New SqlCommand()
            Dim fileObj As StreamReader = Nothing
            Try
                myCmd.Connection = myConn
                myCmd.Connection.Open()
                myCmd.Connection.ChangeDatabase(dbname)
                fileObj = File.OpenText(GetPath() + "datastructure\CreateSql.sql")
                Dim strTemp As String
                ' The script is cut into batches at lines whose trimmed text is GO. For example,
                ' "CREATE TABLE T (...)" followed by "GO" sends one batch, "CREATE TABLE T (...)"
                ' plus a line break. Text after the last GO is read but never executed.
                While fileObj.Peek > -1
                    strTemp = fileObj.ReadLine()
                    If Trim(strTemp) <> "GO" Then
                        ' tSQLstr starts as Nothing, and & treats it as an empty string, so the
                        ' first batch needs no setup.
                        tSQLstr = tSQLstr & strTemp & vbCrLf
                    Else
                        Try
                            myCmd.CommandText = tSQLstr
                            myCmd.ExecuteNonQuery()
                            tSQLstr = ""
                        Catch ex As SqlException
                            If ex.Number = 911 Then  '判断：数据库不存在
                                WriteLog("数据库" + dbname + "不存在，安装程式被终止。请重新安装。如果要创建新的" + dbname + "数据库，请在安装的过程中勾选'创建新数据库'")
                                Throw New InstallException("数据库" + dbname + "不存在，安装程式被终止。请重新安装。如果要创建新的" + dbname + "数据库，请在安装的过程中勾选'创建新数据库'")
                            ElseIf ex.Number = 15180 Or ex.Number = 3716 Or ex.Number = 2714 Or ex.Number = 15029 Then '判断：表、视图、存储过程存在 
                                tSQLstr = ""
                            Else
                                ' The log entry adds the error number. The thrown message does
                                ' not.
                                WriteLog("生成数据库档案失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message & ex.Number.ToString)
                                Throw New InstallException("生成数据库档案失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message)
                            End If
                        End Try
                    End If
                End While
                fileObj.Close()
            Catch ex As Exception
                WriteLog("创建数据库失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
                Throw New InstallException("创建数据库失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
            Finally
                ' This covers the paths where an exception skips the Close above. Closing a reader
                ' twice is harmless.
                If Not fileObj Is Nothing Then fileObj.Close()
                myCmd.Connection.Close()
            End Try

            ' This point is reached only if no exception left the Try. The recursive delete then
            ' removes the script folder and everything in it.
            WriteLog("创建数据库档案成功!")
            '删除Publish目录下创建数据库文件夹
            Directory.Delete(GetPath() + "datastructure", True)
        Else
            Dim myOraConn As OracleConnection
            Dim myOraCmd As OracleCommand
            '''''Oracle数据库更新
            '''''''建立Oracle连接字符串
            myOraConn = New OracleConnection()
            ' The server parameter becomes the Oracle Data Source. DBNAME and IsCreateDataBase
            ' play no part in this branch.
            myOraConn.ConnectionString = "Data Source=" + servername + ";user id=" + _
                                        uid + ";password=" + pwd + ";"
            ''创建数据表
            myOraCmd = New OracleCommand()
            Try
                myOraCmd.Connection = myOraConn
                myOraCmd.Connection.Open()
                Dim fileObj As StreamReader = File.OpenText(GetPath() + "datastructure\CreateOracle.sql")
                Dim strTemp As String
                While fileObj.Peek > -1
                    strTemp = fileObj.ReadLine()
                    If Trim(strTemp) <> "GO" Then
                        tSQLstr = tSQLstr & strTemp & vbCrLf
                    Else
                        Try
                            myOraCmd.CommandText = tSQLstr
                            myOraCmd.ExecuteNonQuery()
                            tSQLstr = ""
                        Catch ex As OracleException
                            WriteLog(ex.Message + "**" + tSQLstr)
                            tSQLstr = ""
                        End Try
                    End If
                End While
                fileObj.Close()
            Catch ex As Exception
                WriteLog("创建数据库失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
                Throw New InstallException("创建数据库失败，安装程式被终止。请重新安装。" + Chr(13) + Chr(10) + "错误讯息:" + ex.Message)
            Finally
                myOraCmd.Connection.Close()
            End Try
            WriteLog("创建数据库档案成功!")
            '删除Publish目录下创建数据库文件夹
            Directory.Delete(GetPath() + "datastructure", True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the given connection, switches to DatabaseName and runs one statement. The Finally
    ''' always closes the connection, so it must arrive closed and can be reused afterwards.
    ''' </summary>
    Public Sub ExecuteSQL(ByVal SQLconnection As SqlConnection, ByVal DatabaseName As String, ByVal SQLstr As String)
        Dim myCommand As New SqlCommand(SQLstr, SQLconnection)
        Try
            myCommand.Connection.Open()
            myCommand.Connection.ChangeDatabase(DatabaseName)
            myCommand.ExecuteNonQuery()
        Catch ex As SqlException
            WriteLog("创建数据库失败，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message)
            Throw New InstallException("创建数据库失败，安装将被终止。请重新安装。" + Chr(13) + Chr(10) + "数据库讯息:" + ex.Message)
        Finally
            myCommand.Connection.Close()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Runs when the base AfterInstall event fires, after Install. Its first WriteLog call
    ''' truncates the log file.
    ''' </summary>
    Private Sub CreateDatabase_AfterInstall(ByVal sender As Object, ByVal e As InstallEventArgs) Handles MyBase.AfterInstall
        '日志记录
        WriteLog("开始安装远帆科技ASP.NET开发平台", True)
        '修改web.config内容
        Dim node As XmlNode
        Dim strPath As String = GetPath()
        Try
            Dim doc As XmlDocument = New XmlDocument
            doc.Load(strPath + "web.config")
            ' The indexers take the first configuration and appSettings child elements. Looping
            ' over a node gives all its child nodes, comments included, hence the filter on "add".
            For Each node In doc("configuration")("appSettings")
                If node.Name = "add" Then
                    If Context.Parameters("DBTYPE") = "1" Then
                        '设置连接字符串
                        If node.Attributes.GetNamedItem("key").Value = "ConnectString" Then
                            ' This matches Install's string, but it points at DBNAME rather than
                            ' master and adds a pool size limit.
                            node.Attributes.GetNamedItem("value").Value = "server=" + Context.Parameters("SERVERNAME") + ";database=" + Context.Parameters("DBNAME") + ";uid=" + Context.Parameters("UID") + ";pwd=" + Context.Parameters("PWD") + ";Max Pool Size=500;"
                        End If
                        If node.Attributes.GetNamedItem("key").Value = "DatabaseType" Then
                            node.Attributes.GetNamedItem("value").Value = "sqlserver"
                        End If
                    Else
                        If node.Attributes.GetNamedItem("key").Value = "ConnectString" Then
                            node.Attributes.GetNamedItem("value").Value = "Data Source=" + Context.Parameters("SERVERNAME") + ";User id=" + _
                                        Context.Parameters("UID") + ";password=" + Context.Parameters("PWD") + ";"
                        End If
                        If node.Attributes.GetNamedItem("key").Value = "DatabaseType" Then
                            node.Attributes.GetNamedItem("value").Value = "oracle"
                        End If
                    End If
                End If
            Next
            ' The file is saved only if every node was processed. An error leaves web.config as it
            ' was on disk.
            doc.Save(strPath + "web.config")
        Catch ex As Exception
            WriteLog("修改web.config出现错误，请重新安装!" + Chr(13) + Chr(10) + ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw New InstallException("修改web.config出现错误，请重新安装!")
        End Try
        WriteLog("修改web.config成功!")
    End Sub


    ''' <summary>
    ''' Builds an AssemblyInstaller for the running assembly to read its file path. It then drops
    ''' the last 18 characters, and callers add file and folder names straight onto what is left.
    ''' </summary>
    Public Function GetPath() As String
        Dim path As String
        Dim ass As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim str(0) As String
        str(0) = ""
        Dim it As New AssemblyInstaller(ass, str)
        path = it.Path
        path = Left(path, Len(path) - 18)
        Return path
    End Function
#Region "写LOG档"
    ''' <summary>
    ''' Opens the file again on every call. Create truncates it and Append adds to the end, while
    ''' FileShare.ReadWrite lets other readers and writers open it at the same time. Each entry is
    ''' the current time between asterisk runs, then the message, with CRLF line endings, in the
    ''' system default encoding.
    ''' </summary>
    Private Sub WriteLog(ByVal ErrMsg As String, Optional ByVal isNewLog As Boolean = False)
        If isNewLog Then
            logStream = New FileStream("c:\BelnerenEngineinstall.log", FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
        Else
            logStream = New FileStream("c:\BelnerenEngineinstall.log", FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
        End If
        Dim sw As New StreamWriter(logStream, System.Text.Encoding.Default)
        sw.Write("**********************" & Now() & "**********************" + Chr(13) + Chr(10) + ErrMsg + Chr(13) + Chr(10))
        sw.Close()
        logStream.Close()
    End Sub
#End Region
#Region "旧代码"
    ''' <summary>
    ''' Reads the file under GetPath line by line and replaces every oldstr with newstr. It then
    ''' truncates the file and writes the result back, ending every line, the last included, with
    ''' CRLF. Any failure is logged and raised as InstallException.
    ''' </summary>
    Private Sub ModifyFiles(ByVal filename As String, ByVal oldstr As String, ByVal newstr As String)
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim strResult, strTemp As String
        Dim strPath As String = GetPath()
        Dim sw As StreamWriter
        Try
            '读入文件
            fs = New FileStream(strPath + filename, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, System.Text.Encoding.Default)
            While sr.Peek > -1
                strTemp = sr.ReadLine()
                strResult = strResult & Replace(strTemp, oldstr, newstr) & vbCrLf
            End While
            sr.Close()
            fs.Close()
            '写入文件
            fs = New FileStream(strPath + filename, FileMode.Truncate, FileAccess.Write)
            sw = New StreamWriter(fs, System.Text.Encoding.Default)
            sw.Write(strResult)
            sw.Close()
            fs.Close()
        Catch ex As Exception
            WriteLog(ex.Message)
            Throw New InstallException("修改" + filename + "文档出现错误，请重新安装!")
        End Try
        WriteLog("修改" + filename + "文档成功!")
    End Sub

    ''' <summary>
    ''' A file that does not exist is ignored, so the call is a no-op when the file is already gone.
    ''' </summary>
    Private Sub DelFile(ByVal FileName As String)
        Dim targetFile As New System.IO.FileInfo(GetPath() + FileName)
        If targetFile.Exists Then
            targetFile.Delete()
        End If
    End Sub
#End Region
End Class
