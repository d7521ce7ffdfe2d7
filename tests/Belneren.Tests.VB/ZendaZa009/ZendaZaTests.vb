Imports System.Configuration
Imports System.IO
Imports Xunit
Imports ZendaZa

Namespace ZendaZa009
    Public Class ZendaZaTests

        ' 009's PostgreSQL provider reads the site's seeded administrator.
        <Fact>
        Public Sub PgSqlProviderRunsAQuery()
            Dim db As New PgSqlProvider(ConfigurationManager.AppSettings("ConnectString"))
            Dim dt As DataTable = db.GetDataTable("select userid from apuser where userid='admin'")
            db.CloseConnection()
            Assert.Equal(1, dt.Rows.Count)
        End Sub

        ' Statements that ExecuteSQL runs between BeginTransaction and CommitTransaction are committed.
        <Fact>
        Public Sub PgSqlProviderCommitsTheStatementsOfATransaction()
            Dim run As String = "Z9" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
            Dim db As New PgSqlProvider(ConfigurationManager.AppSettings("ConnectString"))
            Try
                db.BeginTransaction()
                db.ExecuteSQL("insert into sample (code, name, qty) values ('" & run & "A', 'north', 1)")
                db.ExecuteSQL("insert into sample (code, name, qty) values ('" & run & "B', 'north', 2)")
                db.CommitTransaction()
                Dim dt As DataTable = db.GetDataTable("select code from sample where code like '" & run & "%'")
                Assert.Equal(2, dt.Rows.Count)
            Finally
                Dim clean As New PgSqlProvider(ConfigurationManager.AppSettings("ConnectString"))
                clean.ExecuteSQL("delete from sample where code like '" & run & "%'")
            End Try
        End Sub

        ' A password stored with the default key still decodes after a value was encoded with a key of its own.
        <Fact>
        Public Sub StoredPasswordDecodesAfterAnEncodingWithAnotherKey()
            Dim stored As String = EnOrDecCode.StringEnCode("secret")
            EnOrDecCode.StringEnCode("other", "k9k9k9k9")
            Assert.Equal("secret", EnOrDecCode.StringDecCode(stored))
        End Sub

        ' The FTP client downloads a folder with its sub-folder from the FTP server that scripts/start.sh
        ' starts on 127.0.0.1:2121 (pure-ftpd, user belneren, root /tmp/belneren-ftp/root).
        <Fact>
        Public Sub FtpClientDownloadsAFolder()
            Dim remote As String = "/tmp/belneren-ftp/root/t009"
            Directory.CreateDirectory(Path.Combine(remote, "sub"))
            File.WriteAllText(Path.Combine(remote, "a.txt"), "hello")
            File.WriteAllText(Path.Combine(remote, "sub/b.txt"), "world")
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            Try
                Dim ftp As FTPClient = NewFtpClient()
                ftp.Download("t009", local & "/")
                ftp.Quit()
                Assert.Equal("hello", File.ReadAllText(Path.Combine(local, "t009/a.txt")))
                Assert.Equal("world", File.ReadAllText(Path.Combine(local, "t009/sub/b.txt")))
            Finally
                Directory.Delete(local, True)
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' A client of the FTP server that scripts/start.sh starts, in its root folder.
        Private Shared Function NewFtpClient() As FTPClient
            Dim ftp As New FTPClient()
            ftp.RemoteHost = "127.0.0.1"
            ftp.RemotePort = 2121
            ftp.RemoteUser = "belneren"
            ftp.RemotePass = "belneren"
            ftp.RemotePath = "/"
            Return ftp
        End Function

        ' A folder download fails when a file of its sub-folder cannot be downloaded (the server may not
        ' read it), instead of going on in the sub-folder as if it were the folder.
        <Fact>
        Public Sub FtpClientFolderDownloadFailsWhenASubFolderFileFails()
            Dim remote As String = "/tmp/belneren-ftp/root/t009u"
            Directory.CreateDirectory(Path.Combine(remote, "sub"))
            File.WriteAllText(Path.Combine(remote, "sub/b.txt"), "world")
            File.WriteAllText(Path.Combine(remote, "z.txt"), "last")
            Process.Start("chmod", "000 " & Path.Combine(remote, "sub/b.txt")).WaitForExit()
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            Try
                Dim ftp As FTPClient = NewFtpClient()
                Assert.Throws(Of IOException)(Sub() ftp.Download("t009u", local & "/"))
                ftp.Quit()
            Finally
                Directory.Delete(local, True)
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' A download that does not resume replaces a longer local file of the same name by the server's file.
        <Fact>
        Public Sub FtpClientDownloadReplacesALongerLocalFile()
            Dim remote As String = "/tmp/belneren-ftp/root/t009r"
            Directory.CreateDirectory(remote)
            File.WriteAllText(Path.Combine(remote, "a.txt"), "new")
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            File.WriteAllText(Path.Combine(local, "a.txt"), "the old and longer copy")
            Try
                Dim ftp As FTPClient = NewFtpClient()
                ftp.RemotePath = "/t009r"
                ftp.Download("a.txt", local & "/", "", False)
                ftp.Quit()
                Assert.Equal("new", File.ReadAllText(Path.Combine(local, "a.txt")))
            Finally
                Directory.Delete(local, True)
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' A download of a file that the server refuses (it is not there) fails with the server's answer
        ' and leaves the local file free for the next writer.
        <Fact>
        Public Sub FtpClientRefusedDownloadFailsAndReleasesTheLocalFile()
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            Try
                Dim ftp As FTPClient = NewFtpClient()
                Assert.Throws(Of IOException)(Sub() ftp.Download("t009-missing.txt", local & "/", "", False))
                ftp.Quit()
                File.WriteAllText(Path.Combine(local, "t009-missing.txt"), "mine")
                Assert.Equal("mine", File.ReadAllText(Path.Combine(local, "t009-missing.txt")))
            Finally
                Directory.Delete(local, True)
            End Try
        End Sub

        ' Listing the files or folders of a folder that the server refuses fails with the server's answer.
        <Fact>
        Public Sub FtpClientListingOfAMissingFolderFails()
            Dim ftp As FTPClient = NewFtpClient()
            Assert.Throws(Of IOException)(Function() ftp.GetFiles("t009-missing"))
            Assert.Throws(Of IOException)(Function() ftp.GetDirs("t009-missing"))
            ftp.Quit()
        End Sub

        ' Sum_File counts the files of a folder and its sub-folders into its argument, each time anew.
        <Fact>
        Public Sub FtpClientCountsTheFilesOfAFolder()
            Dim remote As String = "/tmp/belneren-ftp/root/t009c"
            Directory.CreateDirectory(Path.Combine(remote, "sub"))
            File.WriteAllText(Path.Combine(remote, "a.txt"), "a")
            File.WriteAllText(Path.Combine(remote, "sub/b.txt"), "b")
            File.WriteAllText(Path.Combine(remote, "sub/c.txt"), "c")
            Try
                Dim ftp As FTPClient = NewFtpClient()
                Dim first As Object = 0
                ftp.Sum_File("t009c", first)
                Dim second As Object = 0
                ftp.Sum_File("t009c", second)
                ftp.Quit()
                Assert.Equal(3L, CLng(first))
                Assert.Equal(3L, CLng(second))
            Finally
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' A folder download takes every file, also when a file's name holds the word "total".
        <Fact>
        Public Sub FtpClientFolderDownloadKeepsEveryFileBesideASubtotalFile()
            Dim remote As String = "/tmp/belneren-ftp/root/t009t"
            Directory.CreateDirectory(remote)
            File.WriteAllText(Path.Combine(remote, "a.txt"), "first")
            File.WriteAllText(Path.Combine(remote, "subtotal.txt"), "sum")
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            Try
                Dim ftp As FTPClient = NewFtpClient()
                ftp.Download("t009t", local & "/")
                ftp.Quit()
                Assert.True(File.Exists(Path.Combine(local, "t009t/a.txt")))
                Assert.Equal("sum", File.ReadAllText(Path.Combine(local, "t009t/subtotal.txt")))
            Finally
                Directory.Delete(local, True)
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' Listing, downloading or counting a folder leaves the client where it was, so the next call with a
        ' relative folder finds it, also after a folder two levels down.
        <Theory>
        <InlineData("dirs", "t009d")>
        <InlineData("files", "t009d/sub")>
        <InlineData("download", "t009d/sub")>
        <InlineData("count", "t009d/sub")>
        Public Sub FtpClientIsBackInItsFolderAfterAFolderCall(ByVal action As String, ByVal folder As String)
            Dim remote As String = "/tmp/belneren-ftp/root/t009d"
            Directory.CreateDirectory(Path.Combine(remote, "sub"))
            File.WriteAllText(Path.Combine(remote, "a.txt"), "a")
            Dim local As String = Path.Combine(Path.GetTempPath(), "t009-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(local)
            Try
                Dim ftp As FTPClient = NewFtpClient()
                Select Case action
                    Case "dirs" : ftp.GetDirs(folder)
                    Case "files" : ftp.GetFiles(folder)
                    Case "download" : ftp.Download(folder, local & "/")
                    Case "count" : ftp.Sum_File(folder, 0)
                End Select
                Dim files As ArrayList = ftp.GetFiles("t009d")
                ftp.Quit()
                Assert.Equal(New Object() {"a.txt"}, files.ToArray())
            Finally
                Directory.Delete(local, True)
                Directory.Delete(remote, True)
            End Try
        End Sub

        ' A product added to the product list is saved to aplist.xml and read back by a new
        ' DataSchema.
        <Fact>
        Public Sub DataSchemaKeepsTheProductList()
            Dim ds As New DataSchema()
            Dim dt As DataTable = ds.GetDataTable(Tables.APProduct)
            If dt.Rows.Find("T009") Is Nothing Then dt.Rows.Add("T009", "1", "Test product")
            ds.SaveXml()
            Dim row As DataRow = New DataSchema().GetDataTable(Tables.APProduct).Rows.Find("T009")
            Assert.NotNull(row)
            Assert.Equal("Test product", row("ProductName"))
        End Sub

        ' 009's XML provider loads the metadata tables from the xmldata folder of a site (here the copy
        ' of the site the tests run in, one folder above bin/).
        <Fact>
        Public Sub XmlProviderLoadsTheSitesMetadata()
            Dim xml As New iXmlProvider()
            xml.SavePath = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..")) & "/"
            xml.LoadXml()
            Assert.NotNull(xml.SelectSingleRecord("approcess", "ACT"))
        End Sub

        ' 009 reads its settings from Settings/SystemSettings.xml beside its assembly: the site's bin holds
        ' them (scripts/start.sh deploys them with the part), and GetSetting reads a key of them.
        <Fact>
        Public Sub SettingsAreDeployedBesideTheAssemblyAndRead()
            Dim siteBin As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../site/bin")
            Assert.True(File.Exists(Path.Combine(siteBin, "ZendaZa.dll")))
            Assert.True(File.Exists(Path.Combine(siteBin, "Settings/SystemSettings.xml")))
            Assert.Equal("TW", SystemSettings.GetSetting("LanguageType"))
        End Sub

    End Class
End Namespace
