Imports System.IO
Imports System.Net
Imports System.Net.Mail

''' <summary>
''' 日志与邮件：日志写到 SavePath 下 Log\yyyyMMdd.log；邮件用 Settings/SystemSettings.xml 的
''' mailsmtp、mailport、mail、mailuser、mailpwd 设置送出。
''' </summary>
Public Class iMessage

    ''' <summary>
    ''' Logs a plain message with no source; both short overloads pass their defaults on to the
    ''' three-argument WriteLog.
    ''' </summary>
    Public Shared Sub WriteLog(ByVal Message As String)
        WriteLog(Message, False, "")
    End Sub

    Public Shared Sub WriteLog(ByVal Message As String, ByVal IsError As Boolean)
        WriteLog(Message, IsError, "")
    End Sub

    ''' <summary>
    ''' 写日志，写不成功也不抛出例外
    ''' </summary>
    Public Shared Sub WriteLog(ByVal Message As String, ByVal IsError As Boolean, ByVal Source As String)
        ' The empty Catch drops any failure to create the folder or append the file, so callers
        ' can log from their own error handlers without a second exception.
        Try
            Dim logPath As String = Path.Combine(SystemSettings.SavePath, "Log")
            If Not Directory.Exists(logPath) Then
                Directory.CreateDirectory(logPath)
            End If
            ' Each entry is a time stamp, then "Error" or "Message", then the source and a colon,
            ' with the message on the next line. The file name follows the current day, so entries
            ' after midnight start a new file.
            Dim logstr As String = Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & IIf(IsError, "Error", "Message") & " " & Source & ":" & vbNewLine & Message
            File.AppendAllText(Path.Combine(logPath, Now.ToString("yyyyMMdd") & ".log"), logstr & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 把错误寄到设置的邮箱(mail)，寄不出时只写日志
    ''' </summary>
    Public Shared Sub SendErrorByMail(ByVal Source As String, ByVal Body As String)
        Try
            ' A failed send, such as an unreachable server or a bad address, goes to the log as an
            ' error, so this method itself does not throw.
            SendMail(SystemSettings.GetSetting("mail"), Source, Body)
        Catch ex As Exception
            WriteLog(ex.ToString, True, Source)
        End Try
    End Sub

    Public Shared Sub SendMail(ByVal MailTo As String, ByVal Subject As String, ByVal Body As String)
        ' The port stays 25 unless mailport is numeric: "587" gives 587, while empty or
        ' non-numeric text keeps 25.
        Dim port As Integer = 25
        If IsNumeric(SystemSettings.GetSetting("mailport")) Then
            port = CInt(SystemSettings.GetSetting("mailport"))
        End If
        Using smtp As New SmtpClient(SystemSettings.GetSetting("mailsmtp"), port)
            ' Credentials are set only when mailuser is non-empty, and mailpwd is read only in
            ' that case.
            If SystemSettings.GetSetting("mailuser") <> "" Then
                smtp.Credentials = New NetworkCredential(SystemSettings.GetSetting("mailuser"), SystemSettings.GetSetting("mailpwd"))
            End If
            ' The sender is always the mail setting, so SendErrorByMail sends from and to the same
            ' address. The Using blocks dispose the message and the client even when Send throws.
            Using message As New MailMessage(SystemSettings.GetSetting("mail"), MailTo, Subject, Body)
                smtp.Send(message)
            End Using
        End Using
    End Sub

End Class
