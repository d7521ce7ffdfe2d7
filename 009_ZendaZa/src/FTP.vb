Imports Microsoft.VisualBasic.Logging
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System
Imports System.IO

''' <summary>
''' Implements a blocking FTP client over one TcpClient control connection, with a separate
''' passive-mode data connection for each listing or download. Every public operation logs in on
''' demand, then sends commands through sendCommand, which writes one CRLF-terminated line and reads
''' the reply, so _replyCode and _replyMsg always describe the last command sent. Listings and
''' downloads call createDataConnect (PASV) before sending LIST or RETR, read the data stream until
''' the server closes it, and then read the completion reply from the control stream. Recursive
''' folder walks change the remote directory and restore it afterwards, relying on _remotePath,
''' which is refreshed by PWD after every directory change. Download progress goes out through two
''' events carrying FTPEventArgs; DataStateObject only holds a byte counter.
''' </summary>
Public Class DataStateObject
    Public BytesTransfered As Long = 0
End Class

' Ftp client.
Public Class FTPClient

    ''' <summary>
    ''' Connection settings set by the caller before Login; _remotePath also tracks the server's
    ''' current directory once logged in.
    ''' </summary>
    Private _remoteHost As String, _remotePath As String, _remoteUser As String, _remotePass As String
    Private _remotePort As Int32

    ''' <summary>
    ''' _replyMsg is the final line of the last control reply and _replyCode is its three-digit
    ''' status, overwritten by every readReply.
    ''' </summary>
    Private _msg As String, _replyMsg As String
    Private _replyCode As Integer

    ''' <summary>
    ''' Count from the latest stream Read, shared by the control-reply reader and the data-transfer
    ''' loops.
    ''' </summary>
    Private bytes As Integer

    Public Const BLOCK_SIZE As Integer = 1024 '定义缓冲区大小的常量

    ''' <summary>
    ''' One 1024-byte buffer reused for control and data reads; this only works because every read
    ''' is synchronous and nothing reads from two streams at once.
    ''' </summary>
    Private buffer As Byte() = New Byte(BLOCK_SIZE - 1) {}
    ''' <summary>
    ''' Set only after the USER/PASS exchange succeeds and cleared by Quit; the public methods check
    ''' it to decide whether to log in first.
    ''' </summary>
    Private _isLogin As Boolean
    ''' <summary>
    ''' Holds control-connection text already received but not yet consumed as a reply line, so
    ''' replies that arrive together are not lost.
    ''' </summary>
    Private _replyBuffer As String = ""

    ''' <summary>
    ''' Encoding.Default gives the platform's default encoding, used for commands, replies and
    ''' listing text alike.
    ''' </summary>
    Private textEncoding As Encoding = Encoding.Default
    Private ftpTcpClient As TcpClient
    Private myStream As NetworkStream

    Private _fileSize As Long
    Dim _Sum_File As Int64 = 0
    Dim _Sum_Folder As Int64 = 0


    Public Property RemoteHost() As String
        Get
            Return _remoteHost
        End Get
        Set(ByVal Value As String)
            _remoteHost = Value
        End Set
    End Property

    Public Property RemotePort() As Int32
        Get
            Return _remotePort
        End Get
        Set(ByVal Value As Int32)
            _remotePort = Value
        End Set
    End Property

    Public Property RemotePath() As String
        Get
            Return _remotePath
        End Get
        Set(ByVal Value As String)
            _remotePath = Value
        End Set
    End Property

    Public WriteOnly Property RemoteUser() As String
        Set(ByVal Value As String)
            _remoteUser = Value
        End Set
    End Property

    Public WriteOnly Property RemotePass() As String
        Set(ByVal Value As String)
            _remotePass = Value
        End Set
    End Property

    '登陆
    Public Sub Login()
        ' The control connection opens in the constructor call; the caught socket error is
        ' rethrown with only its error code.
        Try
            ftpTcpClient = New TcpClient(_remoteHost, _remotePort)
            myStream = ftpTcpClient.GetStream()

        Catch ex As SocketException
            Throw New SocketException(ex.ErrorCode)
        End Try
        ' The server speaks first: a 220 greeting must arrive before any command is sent.
        readReply()
        If _replyCode <> 220 Then
            Quit()
            ' Substring(4) drops the three-digit code and the separator, leaving only the server's
            ' text for the exception message.
            Throw New IOException(_replyMsg.Substring(4))
        End If

        sendCommand("USER " + _remoteUser)
        If Not (_replyCode = 331 Or _replyCode = 230) Then
            ' a 230 reply is possible if the server does not require a password
            '	to identify a given username: treat as success
            Throw New IOException(_replyMsg.Substring(4))
        End If

        ' USER can answer 230 (logged in without a password) or 331 (password required); PASS is
        ' sent only in the 331 case.
        If _replyCode <> 230 Then
            'If not immediately logged on with just user-name, send password.
            sendCommand("PASS " + _remotePass)
            ' 202 means the server treats the password as superfluous, so it also counts as
            ' success.
            If Not (_replyCode = 230 Or _replyCode = 202) Then
                Throw New IOException(_replyMsg.Substring(4))
            End If
        End If

        ' The flag must be set before ChDir, because ChDir calls Login whenever the flag is false,
        ' and that would start the handshake again.
        _isLogin = True
        'Set current dir to home dir.
        ChDir(RemotePath)
    End Sub

    Public Sub New()

    End Sub

    '得到当前目录下的所有文件和文件夹
    Public Function GetDir() As ArrayList
        ' Lists the directory held in _remotePath, which the latest ChDir, UpDir or ShowCurrentDir
        ' has set.
        Return GetDir(_remotePath)
    End Function

    Public Function GetDir(ByVal P_remotePath As String) As ArrayList
        If Not _isLogin Then
            Login()
        End If

        Dim s As NetworkStream
        ' The passive data connection has to exist before LIST, since the server sends the listing
        ' over it right after its 150/125 reply.
        s = createDataConnect()

        sendCommand("LIST " + P_remotePath)
        If Not (_replyCode = 150 Or _replyCode = 125) Then
            'ideally '150 File status okay; about to open data connection.'
            'but FEG gives '125 Data connection already open.  Transfer starting.',
            '	which while should be file status okay
            '	Returns empty result set from current directory
            Return Nothing
        End If

        'use the data socket
        _msg = ""

        ' The loop ends when Read returns 0, which happens once the server closes the data
        ' connection after sending the whole listing.
        Do  '此循环可以检测文件传输是否完成，若没有结完，就一直接收数据
            bytes = s.Read(buffer, 0, buffer.Length) '接收数据
            _msg += textEncoding.GetString(buffer, 0, bytes) '转换数据类型，并追加到字符串上

        Loop While (bytes > 0) '此循环可以检测文件传输是否完成，若没有结完，就一直接收数据

        '本段代码可以过滤掉一些空的文件夹和文件名字 
        Dim fileIndex As Integer = 0
        Dim mes As String() = Nothing
        ' Only a lowercase "total" at position 0 skips the first line; any other header is kept as
        ' an entry.
        If _msg.IndexOf("total") = 0 Then '目录的开头一行有可能是"Total: "开头，有可能不是
            fileIndex = 1
        End If

        ' Lines are split on LF only; the CR left on each piece is trimmed in the loop below.
        mes = _msg.Split(New [Char]() {ControlChars.Lf})

        ' The data stream is closed before reading the completion reply, so the 226 belongs to
        ' this transfer.
        s.Close()
        readReply()

        If _replyCode <> 226 Then
            'ideally '226 Transfer complete.' (RFC 959)
            '	But FEG gives '250 Directory listing successful.' (not in RFC 959)
            '		and wu-2.6.2(1) gives '226-Options: -a -l', and then '226 Transfer complete.' (wu-2.6.2(38) is still '226 Transfer')
            Throw New IOException(_replyMsg.Substring(4))
        End If

        Dim pathList As New ArrayList()
        Dim n As Integer = mes.Length

        ' A listing that ends in LF yields an empty last element, so the loop stops at n-2. For
        ' example "a\r\nb\r\n" splits into {"a\r","b\r",""}, n=3, and indexes 0 to 1 are used.
        For i As Integer = fileIndex To n - 2 '最后一行文件必须从总行数-2开始，因为最后1行是1个空行
            Dim line As String = mes(i).TrimEnd(New [Char]() {ControlChars.Cr})
            ' Lines naming the "." and ".." entries are dropped so that callers which recurse into
            ' directories never revisit the same or the parent folder.
            If line.EndsWith(" .") OrElse line.EndsWith(" ..") Then Continue For '有的服务器会列出 . 与 ..
            pathList.Add(line)
        Next

        Return pathList
    End Function

    '得到当前目录下的所有文件
    Public Function GetFiles() As ArrayList
        Return GetFiles(RemotePath)
    End Function

    Public Function GetFiles(ByVal P_remoteFolder As String) As ArrayList
        Try
            Dim Dirs As New ArrayList()

            If Not _isLogin Then
                Login()
            End If
            ' Sends TYPE I (binary) before the listing; this does not affect how the listing text
            ' is decoded.
            SetTransferMode(True)

            ' The current path is saved so the caller ends in the same remote directory; ChDir
            ' below replaces _remotePath through PWD.
            Dim curDir As String = _remotePath
            ChDir(P_remoteFolder)

            ' The overload without arguments lists _remotePath, which now points at P_remoteFolder
            ' after the ChDir.
            Dim path As ArrayList = GetDir()
            If path IsNot Nothing Then
                For i As Integer = 0 To path.Count - 1
                    Dim strpath As String
                    strpath = CStr(path(i))
                    ' strall takes the first eight space-separated fields of a Unix-style listing
                    ' line, and strpath keeps the rest, which is the entry name.
                    Dim strall(7) As String
                    Dim j As Integer = 0
                    Dim k As Integer = strpath.IndexOf(" ")

                    ' Example: "drwxr-xr-x 2 u g 4096 Jan 1 12:00 docs" leaves
                    ' strall(0)="drwxr-xr-x" ... strall(7)="12:00" and strpath="docs"; Trim after
                    ' each cut collapses runs of spaces, so aligned columns still parse.
                    While (j < strall.Length)

                        strall(j) = strpath.Substring(0, k)
                        strpath = strpath.Substring(k)

                        strpath = strpath.Trim()
                        j = j + 1
                        k = strpath.IndexOf(" ")
                    End While

                    ' A permission string that starts with "d" marks a directory, which GetFiles
                    ' leaves out; every other entry type is kept.
                    If (strall(0).Substring(0, 1).ToUpper() = "D") Then
                        Continue For
                    End If
                    Dirs.Add(strpath)
                Next
            End If

            ChDir(curDir) '回到原来的目录
            Return Dirs
        Catch ex As Exception
            Throw
        End Try

        Return Nothing
    End Function

    '更改远端工作目录
    Public Sub ChDir(ByVal P_remoteFolder As String)
        If Not _isLogin Then
            Login()
        End If

        ' CWD must answer 250; the PWD issued by ShowCurrentDir afterwards stores the server's
        ' absolute form of the new directory in _remotePath.
        sendCommand("CWD " + P_remoteFolder)
        If _replyCode <> 250 Then
            Throw New IOException(_replyMsg.Substring(4))
        End If

        ShowCurrentDir()
    End Sub

    '显示当前目录	
    Public Function ShowCurrentDir() As String
        If Not _isLogin Then
            Login()
        End If

        sendCommand("PWD")
        If _replyCode <> 257 Then
            Throw New IOException(_replyMsg.Substring(4))
        End If

        ' The path sits between the first two double quotes of the 257 reply: '257 "/pub" is
        ' current directory' gives /pub.
        Dim quoteFirst As Integer = _replyMsg.IndexOf(Char.Parse(""""))
        Dim quoteSecond As Integer = _replyMsg.IndexOf(Char.Parse(""""), quoteFirst + 1)
        _remotePath = _replyMsg.Substring(quoteFirst + 1, quoteSecond - quoteFirst - 1)

        ' Returns the whole reply line, not only the extracted path.
        Return _replyMsg
    End Function

    '上一层目录
    Public Sub UpDir()
        If Not _isLogin Then
            Login()
        End If
        ' CDUP moves to the parent directory; like ChDir, it resynchronises _remotePath through
        ' PWD.
        sendCommand("CDUP")
        If _replyCode <> 250 Then
            Throw New IOException(_replyMsg.Substring(4))
        End If
        ShowCurrentDir()
    End Sub

    '发送命令
    Private Sub sendCommand(ByVal P_command As String)
        '将输入的字符串命令转换成ASCII的格式
        Dim cmdBytes() As Byte = textEncoding.GetBytes(P_command + Chr(13) + Chr(10))
        ' The reply is read straight after the write, so each command is fully answered before the
        ' caller looks at _replyCode.
        myStream.Write(cmdBytes, 0, cmdBytes.Length)
        readReply()
    End Sub

    Private Sub readReply()
        _msg = ""
        _replyMsg = readLine()
        ' The first three characters of the final reply line become the status code, e.g. "257
        ' ..." gives 257.
        _replyCode = Integer.Parse(_replyMsg.Substring(0, 3))
    End Sub

    Private Function readLine() As String
        '一次收到的数据可能含多行回应(如 150 与 226 同时到达)，未读的行留给下一次
        Do While _replyBuffer.IndexOf(ControlChars.Lf) < 0
            bytes = myStream.Read(buffer, 0, buffer.Length)
            ' If the server closes the connection, the loop stops with whatever text has been
            ' buffered.
            If bytes <= 0 Then Exit Do
            _replyBuffer &= textEncoding.GetString(buffer, 0, bytes)
        Loop

        Dim pos As Integer = _replyBuffer.IndexOf(ControlChars.Lf)
        ' Takes one line without its CR/LF and keeps the remaining text in the buffer for the next
        ' call.
        _msg = _replyBuffer.Substring(0, pos).TrimEnd(ControlChars.Cr)
        _replyBuffer = _replyBuffer.Substring(pos + 1)

        ' A character other than a space after the code marks a multi-line reply such as
        ' "226-Options: -a -l", so reading continues until a line like "226 Transfer complete."
        ' ends it.
        If Not _msg.Substring(3, 1).Equals(" ") Then Return (readLine())

        Return _msg
    End Function

    '退出
    Public Function Quit() As Long
        If ftpTcpClient IsNot Nothing Then
            ' QUIT is sent and its reply read before the sockets are closed.
            sendCommand("QUIT")

            myStream.Close()
            ftpTcpClient.Close()

            myStream = Nothing
            ftpTcpClient = Nothing
            ' Leftover reply text is discarded so that a later Login does not parse stale lines
            ' from the closed connection.
            _replyBuffer = ""
        End If

        ' The flag is cleared even when no connection existed, so the next operation logs in
        ' again.
        _isLogin = False
    End Function

    Private Function createDataConnect() As NetworkStream
        sendCommand("PASV")
        '227 Entering passive mode. (h1,h2,h3,h4,p1,p2)
        If _replyCode <> 227 Then
            Throw New IOException(_replyMsg.Substring(4))
        End If

        '227 Entering Passive Mode (h1,h2,h3,h4,p1,p2).
        'ip is h1.h2.h3.h4 and port is p1*256+p2
        Dim ipString As String
        Dim dataStream As NetworkStream
        Dim dataTcpClient As TcpClient
        Dim dataEndPoint As IPEndPoint
        Dim dataPort As Integer

        Dim startPos As Integer
        Dim endPos As Integer

        ' The six comma-separated numbers are taken from between the parentheses of the 227 reply.
        startPos = _replyMsg.IndexOf("("c)
        endPos = _replyMsg.IndexOf(")"c)

        Dim ipNums As String = _replyMsg.Substring(startPos + 1, endPos - startPos - 1)

        'reply message viewed as string array, each item stores one part of ip address or port
        'the length of this array is 6
        Dim ipBytes() As Integer
        Dim len, ipNum As Integer
        ipBytes = New Integer(5) {}
        len = ipNums.Length
        ipNum = 0

        Dim tmpNum As String = ""
        Dim ch As Char
        For i As Integer = 0 To len - 1
            ' Characters are scanned one by one: digits build the current number, and a comma or
            ' the last character stores it in ipBytes; any other character makes the reply
            ' invalid.
            If ipNum <= 6 Then
                ch = Char.Parse(ipNums.Substring(i, 1))
                If Char.IsDigit(ch) Then
                    tmpNum &= ch
                ElseIf Not ch = ","c Then
                    Throw New IOException("无效的PASV回答：" + _replyMsg)
                End If

                If ch = ","c Or i + 1 = len Then
                    Try
                        ' Integer.Parse fails on an empty field (e.g. two commas in a row), and
                        ' that failure becomes the same invalid-PASV error.
                        ipBytes(ipNum) = Integer.Parse(tmpNum)
                        ipNum += 1
                        tmpNum = ""
                    Catch ex As Exception
                        Throw New IOException("无效的PASV回答：" + _replyMsg)
                    End Try
                End If
            End If
        Next

        ipString = ipBytes(0) & "." & ipBytes(1) & "." & ipBytes(2) & "." & ipBytes(3)
        ' The port is the high byte times 256 plus the low byte; for example p1=19 and p2=137 give
        ' 19*256+137 = 5001.
        dataPort = ipBytes(4) * 256 + ipBytes(5)

        '连接到服务器
        dataTcpClient = New TcpClient()
        dataEndPoint = New IPEndPoint(IPAddress.Parse(ipString), dataPort)
        Try
            ' Any connect failure is reported as a general IOException and the original exception
            ' is not kept.
            dataTcpClient.Connect(dataEndPoint)
            dataStream = dataTcpClient.GetStream()


        Catch ex As Exception
            Throw New IOException("连接远程服务器时发生错误！")
        End Try
        Return dataStream
    End Function

    Public Sub SetTransferMode(ByVal P_mode As Boolean)
        ' True selects binary (TYPE I), False ASCII (TYPE A); the server must answer 200.
        If P_mode Then sendCommand("TYPE I") Else sendCommand("TYPE A")
        If _replyCode <> 200 Then
            Throw New IOException(_replyMsg.Substring(4))
        End If
    End Sub

    Public Function GetDirs() As ArrayList
        Return GetDirs(RemotePath)
    End Function

    Public Function GetDirs(ByVal P_remoteFolder As String) As ArrayList
        Try
            Dim Dirs As New ArrayList()

            If Not _isLogin Then
                Login()
            End If
            SetTransferMode(True)

            Dim curDir As String = _remotePath
            ChDir(P_remoteFolder)

            Dim path As ArrayList = GetDir()
            If path IsNot Nothing Then
                For i As Integer = 0 To path.Count - 1
                    Dim strpath As String
                    strpath = CStr(path(i))
                    Dim strall(7) As String
                    Dim j As Integer = 0
                    Dim k As Integer = strpath.IndexOf(" ")

                    While (j < strall.Length)

                        strall(j) = strpath.Substring(0, k)
                        strpath = strpath.Substring(k)

                        strpath = strpath.Trim()
                        j = j + 1
                        k = strpath.IndexOf(" ")
                    End While

                    ' The reverse of GetFiles: only entries whose permission string starts with
                    ' "d" are returned, by name.
                    If (strall(0).Substring(0, 1).ToUpper() = "D") Then
                        Dirs.Add(strpath)
                    End If
                Next
            End If

            ChDir(curDir) '回到原来的目录
            Return Dirs
        Catch ex As Exception
            Throw
        End Try

        Return Nothing
    End Function

    '下载文件夹
    Public Sub Download(ByVal P_remoteFolder As String, ByVal P_localPath As String)
        Try
            If Not _isLogin Then
                Login()
            End If
            SetTransferMode(True)

            ' The local folder is named by plain concatenation, so P_localPath is expected to end
            ' with a separator.
            If Not Directory.Exists(P_localPath + P_remoteFolder) Then
                Directory.CreateDirectory(P_localPath + P_remoteFolder)
            End If
            Dim curDir As String = _remotePath
            ChDir(P_remoteFolder)

            Dim path As ArrayList = GetDir()
            If path IsNot Nothing Then
                For i As Integer = 0 To path.Count - 1
                    Dim strpath As String = CStr(path(i))
                    Dim strall(7) As String
                    Dim j As Integer = 0
                    Dim k As Integer = strpath.IndexOf(" ")
                    While (j < strall.Length)
                        strall(j) = strpath.Substring(0, k)
                        strpath = strpath.Substring(k)
                        strpath = strpath.Trim()
                        j = j + 1
                        k = strpath.IndexOf(" ")
                    End While
                    ' Remote names that would resolve outside the local target folder (absolute
                    ' paths, ".." segments) are skipped before anything is written.
                    If Not IsInsideFolder(P_localPath & P_remoteFolder & "/", strpath) Then
                        Continue For
                    End If
                    If (strall(0).Substring(0, 1).ToUpper() = "D") Then
                        ' A subdirectory is downloaded by recursing with the current local folder
                        ' as the new base, so the remote tree is mirrored level by level.
                        Download(strpath, P_localPath & P_remoteFolder & "/")
                    Else
                        ' A file is fetched through the four-argument overload, with an empty
                        ' local name meaning "use the remote name" and without resume.
                        Download(strpath, P_localPath & P_remoteFolder & "/", "", False)

                    End If

                Next

            End If
            ' Restores the remote directory saved above, so the recursive call returns its caller
            ' to the folder it was listing.
            ChDir(curDir) '回到原来的目录
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether P_name, joined to P_folder, still points inside P_folder after
    ''' normalisation.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal P_folder As String, ByVal P_name As String) As Boolean
        Try
            If P_name.Length = 0 OrElse Path.IsPathRooted(P_name) Then Return False
            ' The base is given exactly one trailing separator so that a sibling like "C:\dl\ab"
            ' does not count as inside "C:\dl\a".
            Dim baseFull As String = Path.GetFullPath(P_folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim targetFull As String = Path.GetFullPath(P_folder & P_name)
            ' The target must be strictly longer than the base, so an empty or "." result equal to
            ' the folder itself is rejected; "x" under "C:\dl\a/" gives "C:\dl\a\x" and passes,
            ' while "..\b" gives "C:\dl\b" and fails.
            Return targetFull.Length > baseFull.Length AndAlso targetFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Names that GetFullPath cannot resolve, such as ones with invalid characters, count
            ' as outside.
            Return False
        End Try
    End Function

    Public Sub Download(ByVal P_remoteFileName As String, ByVal P_localPath As String, ByVal P_localFileName As String, ByVal P_isResume As Boolean)
        Dim s As NetworkStream = Nothing
        Dim output As FileStream = Nothing

        Try
            If Not _isLogin Then
                Login()
            End If
            SetTransferMode(True)

            If P_localFileName.Equals("") Then
                P_localFileName = P_remoteFileName
            End If

            ' The file is created empty if missing so that FileMode.Open below can open it without
            ' truncating existing content needed for resume.
            If Not File.Exists(P_localPath + P_localFileName) Then
                Dim st As Stream = File.Create((P_localPath + P_localFileName))
                st.Close()
            End If
            output = New FileStream(P_localPath + P_localFileName, FileMode.Open)


            ' The data connection is set up before REST and RETR, as the transfer starts on it as
            ' soon as RETR is accepted.
            s = createDataConnect()

            Dim file_size As Long = 0

            If P_isResume Then
                file_size = output.Length
                If file_size > 0 Then

                    ' REST asks the server to start at the current local length; 350 accepts, and
                    ' any other answer falls back to a full download from offset 0.
                    sendCommand("REST " & file_size)
                    If _replyCode <> 350 Then
                        'alas, resuming not supported. reset to 0.
                        file_size = 0
                    End If
                End If
                If file_size > 0 Then

                    ' Writing then continues after the bytes already on disk.
                    output.Seek(file_size, SeekOrigin.Begin)
                End If
            End If

            ' The remote file is addressed as the current directory plus "/" plus the name, not
            ' relative to the server's working directory.
            sendCommand("RETR " + _remotePath + "/" + P_remoteFileName)
            If Not (_replyCode = 150 Or _replyCode = 125) Then
                ' 150 File status okay; about to open data connection.
                ' OR 125 Data connection already open; Transfer starting.
                Throw New IOException(_replyMsg.Substring(4))
            End If
            ' The local file is truncated only after the server has accepted RETR, so a refused
            ' request leaves existing content untouched.
            If file_size = 0 Then output.SetLength(0)

            '解析返回的消息，例如：150 Opening ASCII mode data connection for tesg.exe (60312 bytes)

            'if the data to be transferred is huge, it might take several tries to get it all.
            'keep trying until all the data is retrieved.
            '2005-3-9 增加文件大小的获取，和进度显示
            Dim startPos As Integer = _replyMsg.IndexOf("(")
            ' A reply such as "150 Opening ... for tesg.exe (60312 bytes)" gives "60312 bytes"
            ' between the parentheses.
            Dim endPos As Integer = _replyMsg.IndexOf(")")
            Dim fileSizeStr As String
            Dim msgs() As String
            Try
                fileSizeStr = _replyMsg.Substring(startPos + 1, endPos - startPos - 1)
            Catch e As Exception
                ' When the parentheses cannot be used, the whole reply line is split instead.
                fileSizeStr = _replyMsg
            End Try

            msgs = fileSizeStr.Split(Char.Parse(" "))
            Try
                '"0 + _filePos" is the size of the file before the downloading
                'you can treat it as either "the size of the already downloaded part"
                'or "the start position of the downloading".
                'P.S. If the data (whole file or the remained part) is too huge
                'we can't know the only size from the data .
                _fileSize = Convert.ToInt64(msgs(0))

            Catch e As Exception
                ' A first token that is not a number leaves the total size at 0 for the progress
                ' events.
                _fileSize = 0

            End Try

            '开始进行下载
            Call FileDownloading(P_localFileName, 0 + _fileSize, _remotePath, P_localPath)
            Do
                bytes = s.Read(buffer, 0, buffer.Length)
                ' On the final pass Read returns 0 and Write is given a count of 0, so nothing is
                ' written before the loop exits.
                output.Write(buffer, 0, bytes)
                If (bytes <= 0) Then
                    Exit Do
                End If
                ' Raised for every received chunk with that chunk's byte count, not a running
                ' total; handlers must add them up themselves.
                Call FileDownloadCompleted(bytes, _fileSize, P_localFileName)
            Loop

            ' Both streams are closed before the final reply is read; the server sends 226 or 250
            ' once the data connection ends.
            output.Close()
            s.Close()
            readReply()
            If Not (_replyCode = 226 Or _replyCode = 250) Then
                Throw New IOException(_replyMsg.Substring(4))
            End If
        Catch ex As Exception
            ' On any failure the local file and data stream are closed and the original exception
            ' is rethrown to the caller.
            If output IsNot Nothing Then output.Close()
            If s IsNot Nothing Then s.Close()
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Counts the non-directory entries under P_remoteFolder recursively, adding one to File_Sum
    ''' per file; directories themselves are not counted.
    ''' </summary>
    Public Sub Sum_File(ByVal P_remoteFolder As String, ByRef File_Sum As Object)
        Try
            If Not _isLogin Then
                Login()
            End If
            SetTransferMode(True)
            Dim curDir As String = _remotePath
            ChDir(P_remoteFolder)

            Dim path As ArrayList = GetDir()

            If path IsNot Nothing Then
                For i As Integer = 0 To path.Count - 1
                    Dim strpath As String = CStr(path(i))
                    Dim strall(7) As String
                    Dim j As Integer = 0
                    Dim k As Integer = strpath.IndexOf(" ")
                    While (j < strall.Length)
                        strall(j) = strpath.Substring(0, k)
                        strpath = strpath.Substring(k)
                        strpath = strpath.Trim()
                        j = j + 1
                        k = strpath.IndexOf(" ")
                    End While
                    If (strall(0).Substring(0, 1).ToUpper() = "D") Then
                        ' File_Sum is passed ByRef into the recursion, so counts from nested
                        ' folders add to the same caller variable.
                        Sum_File(strpath, File_Sum)
                    Else
                        ' The increment uses late binding on the Object value; _Sum_File keeps the
                        ' most recent total as well.
                        _Sum_File = File_Sum + 1
                        File_Sum = _Sum_File

                    End If

                Next

            End If

            ChDir(curDir) '回到原来的目录
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Event E_FileDownloadCompleted As FTPEventHandler
    Public Event E_FileDownloading As FTPEventHandler

    Public Delegate Sub FTPEventHandler(ByVal sender As Object, ByVal e As FTPEventArgs)

    ''' <summary>
    ''' Overridable, so a derived class can act on completed chunks before or instead of raising the
    ''' public event.
    ''' </summary>
    Public Overridable Sub OnFileDownloadCompleted(ByVal e As FTPEventArgs)
        RaiseEvent E_FileDownloadCompleted(Me, e)
    End Sub
    ''' <summary>
    ''' Wraps the chunk size, expected total and file name (as Message) in FTPEventArgs and raises
    ''' E_FileDownloadCompleted.
    ''' </summary>
    Public Sub FileDownloadCompleted(ByVal P_transferedBytes As Long, ByVal P_totalBytes As Long, ByVal P_message As String)
        Dim e As New FTPEventArgs
        e.TotalBytes = P_totalBytes
        e.TransferedBytes = P_transferedBytes
        e.Message = P_message
        OnFileDownloadCompleted(e)
    End Sub

    Public Overridable Sub OnFileDownloading(ByVal e As FTPEventArgs)
        RaiseEvent E_FileDownloading(Me, e)
    End Sub
    ''' <summary>
    ''' Builds the start-of-transfer arguments with remote path, local path, file name and total
    ''' size, then raises E_FileDownloading.
    ''' </summary>
    Public Sub FileDownloading(ByVal P_filename As String, ByVal P_filesize As Long, ByVal P_remotePath As String, ByVal P_localPath As String)
        Dim e As New FTPEventArgs

        e.remotePath = P_remotePath
        e.localPath = P_localPath
        e.FileName = P_filename
        e.TotalBytes = P_filesize
        OnFileDownloading(e)
    End Sub

End Class

''' <summary>
''' Carries progress data for the download events; each raise uses a fresh instance, and the fields
''' a raise does not set keep their defaults.
''' </summary>
Public Class FTPEventArgs
    Inherits EventArgs


    Private _message As String
    Private _timeElapsed As Integer
    Private _totalBytes As Long
    Private _transferedBytes As Long
    Private _filename As String

    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal Value As String)
            _message = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _filename
        End Get
        Set(ByVal Value As String)
            _filename = Value
        End Set
    End Property

    Private _remotePath As String
    Private _localPath As String


    Public Property remotePath() As String
        Get
            Return _remotePath
        End Get
        Set(ByVal Value As String)
            _remotePath = Value
        End Set
    End Property

    Public Property localPath() As String
        Get
            Return _localPath
        End Get
        Set(ByVal Value As String)
            _localPath = Value
        End Set
    End Property

    Public Property TimeElapsed() As Integer
        Get
            Return _timeElapsed
        End Get
        Set(ByVal Value As Integer)
            _timeElapsed = Value
        End Set
    End Property

    Public Property TotalBytes() As Long
        Get
            Return _totalBytes
        End Get
        Set(ByVal Value As Long)
            _totalBytes = Value
        End Set
    End Property

    Public Property TransferedBytes() As Long
        Get
            Return _transferedBytes
        End Get
        Set(ByVal Value As Long)
            _transferedBytes = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives an empty message and zero counters, so handlers never see a null Message from this
    ''' constructor.
    ''' </summary>
    Public Sub New()
        _message = String.Empty
        _timeElapsed = 0
        _totalBytes = 0
        _transferedBytes = 0
        _filename = Nothing
    End Sub

    ''' <summary>
    ''' Sets only the message; the other fields keep the language defaults of zero and Nothing.
    ''' </summary>
    Public Sub New(ByVal P_message As String)
        _message = P_message
    End Sub



End Class
