' Gathers Windows host helpers: finding, querying, starting and stopping Windows services through
' ServiceController, reading a service's executable path from the registry, running the
' framework's installutil to install or remove a service, sending a log record as XML to a web
' service, and listing IIS sites and their applications into a DataTable. Every member is Shared
' and keeps no state between calls. SetServiceStatus depends on ServiceStatus, and the "01"/"02"
' codes returned by ServiceStatus are the contract between the two.
Imports System
Imports Microsoft.Win32
Imports System.Data.SqlClient
Public Class Common
    ' 檢查 window service 是否存在
    Public Shared Function ServiceIsExist(ByVal ServiceName As String) As Boolean
        ' Defaults to a whole-name comparison that ignores case.
        Return ServiceIsExist(ServiceName, CompareMethod.Completed)
    End Function
    Public Shared Function ServiceIsExist(ByVal ServiceName As String, ByVal type As CompareMethod) As Boolean
        ' Both names are lowercased here and again by the caller, so case never affects either
        ' comparison.
        Dim IsCompare As Func(Of String, String, Boolean) = Function(m1, m2) m1.ToLower().Equals(m2.ToLower())
        If type = CompareMethod.HeaderSame Then
            ' HeaderSame tests for a substring, not a prefix: asking for "sql" matches
            ' "MSSQLSERVER" as well as "SQLWriter".
            IsCompare = Function(m1, m2) m1.ToLower().Contains(m2.ToLower())
        End If

        Dim service As System.ServiceProcess.ServiceController()
        service = System.ServiceProcess.ServiceController.GetServices()
        ' Returns on the first match. Under HeaderSame an empty ServiceName matches any installed
        ' service, because every name contains the empty string.
        For Each sc As System.ServiceProcess.ServiceController In service
            If IsCompare(sc.ServiceName.ToLower(), ServiceName.ToLower()) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Enum CompareMethod
        Completed
        HeaderSame
    End Enum

    ' 取得 window service 狀態
    Public Shared Function ServiceStatus(ByVal ServiceName As String) As String
        ' Returns "02" for Stopped or StopPending and "01" for every other state, including
        ' StartPending, Running and Paused. Status is read from the live service, so for a name
        ' that is not installed the controller throws and the exception reaches the caller.
        ServiceStatus = "02"
        Dim service As System.ServiceProcess.ServiceController = New System.ServiceProcess.ServiceController(ServiceName)
        If (service.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Or service.Status = System.ServiceProcess.ServiceControllerStatus.StopPending) Then
            ServiceStatus = "02"
        Else
            ServiceStatus = "01"
        End If
        service.Dispose()
    End Function

    ' 取得window service 執行檔的路徑
    Public Shared Function GetServiceExePath(ByVal ServiceName As String) As String
        'HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Services
        Dim lRegKey As Microsoft.Win32.RegistryKey
        Dim lRegKeyBnr As Microsoft.Win32.RegistryKey
        Dim _Path As String = "SYSTEM\\ControlSet001\\Services"
        lRegKeyBnr = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(_Path, True)
        Dim serviceFound As Boolean = False

        ' The service is looked up by a case-insensitive scan of the subkey names; when nothing
        ' matches, the function returns an empty string.
        For Each childName As String In lRegKeyBnr.GetSubKeyNames()
            If childName.ToLower = ServiceName.ToLower Then
                serviceFound = True
                Exit For
            End If
        Next

        GetServiceExePath = ""
        If serviceFound Then
            lRegKey = lRegKeyBnr.OpenSubKey(ServiceName, False)
            GetServiceExePath = CStr(lRegKey.GetValue("ImagePath"))
            lRegKey.Close()
            ' ImagePath is expected to be wrapped in quotes. These two steps drop the last
            ' character and then the first, so "C:\Svc\a.exe" with its surrounding quotes becomes
            ' C:\Svc\a.exe; the same two characters are removed whether or not quotes are present.
            GetServiceExePath = Left(GetServiceExePath, GetServiceExePath.Length - 1)
            GetServiceExePath = Right(GetServiceExePath, GetServiceExePath.Length - 1)
        End If
        lRegKeyBnr.Close()
    End Function

    ' 安裝 service安裝程式
    Public Shared Sub InstallUtil(ByVal exefile As String, ByVal isInstall As Boolean)
        ' The directory of the assembly that defines Integer is the running framework's install
        ' directory, and installutil.exe is taken from there.
        Dim SysDir As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(GetType(Integer)).Location)
        Dim myProcess As New Process()
        myProcess.StartInfo.FileName = SysDir & "/installutil.exe"
        ' The path is quoted unless it already starts with a quote, which keeps a path with spaces
        ' as one argument. For removal the -u switch is placed before it, giving  -u
        ' "C:\Svc\a.exe".
        If Left(exefile, 1) <> """" Then
            exefile = """" & exefile & """"
        End If
        If isInstall = False Then
            exefile = " -u " & exefile
        End If
        myProcess.StartInfo.Arguments = exefile
        myProcess.Start()
        ' Blocks until installutil finishes; its exit code is not read.
        myProcess.WaitForExit()
        myProcess.Dispose()
    End Sub

    ' 設定Service Status狀況
    Public Shared Sub SetServiceStatus(ByVal ServiceName As String, ByVal Status As Boolean)
        Try
            iMessage.WriteLog("entry SetServiceStatus")
            ' "01" covers every state except stopped and stopping. The service is started only
            ' when a start is asked for and it is outside that group, and stopped only when a stop
            ' is asked for and it is inside it, so a start request on a paused or start-pending
            ' service does nothing.
            Dim cvalue As String = ServiceStatus(ServiceName)
            Dim service As System.ServiceProcess.ServiceController = New System.ServiceProcess.ServiceController(ServiceName)
            If Status And cvalue <> "01" Then
                service.Start()
            ElseIf Not Status And cvalue = "01" Then
                service.Stop()
            End If
            service.Dispose()
        Catch ex As Exception
            ' Failures, including an unknown service name, are logged and swallowed, so the caller
            ' gets no signal.
            iMessage.WriteLog("catch SetServiceStatus" & ex.Message)
        End Try

    End Sub

    ' 寫入log到wan端
    Public Shared Sub WriteLogtoWan(ByVal dbName As String, ByVal Message As String, ByVal cmdType As String, ByVal tablename As String,
        ByVal Hid As String, ByVal SiteID As String)
        Try

            Dim dtime As String
            Dim ddate As String
            Dim xmlstr As String
            ' The string has twelve placeholders, {0} to {11}, which String.Format fills in order
            ' below, and the doubled maclog element wraps a single record. The message sits in a
            ' CDATA section, so markup characters in it need no escaping.
            xmlstr = "<maclog><maclog>"
            xmlstr += "<macid>{0}</macid><vdno>{1}</vdno>"
            xmlstr += "<beforeversion>{2}</beforeversion><version>{3}</version>"
            xmlstr += "<memo><![CDATA[{4}]]></memo><ddatetime>{5}</ddatetime>"
            xmlstr += "<dtype>{6}</dtype><tablename>{7}</tablename>"
            xmlstr += "<hid>{8}</hid><siteid>{9}</siteid><ddate>{10}</ddate><dtime>{11}</dtime>"
            xmlstr += "</maclog></maclog>"
            Dim nowTime As Date = Now
            ' A quoted "/" in a format string stays a slash whatever the culture's date separator
            ' is, so the Replace finds no "-" to change.
            ddate = nowTime.ToString("yyyy'/'MM'/'dd").Replace("-", "/")
            nowTime = Now
            dtime = nowTime.ToString("HH:mm:ss")
            ' MachineID and dbName fill macid and vdno, and both version fields are left empty.
            ' The date and time appear combined in ddatetime and again separately in ddate and
            ' dtime.
            xmlstr = String.Format(xmlstr, SystemSettings.GetSetting("MachineID"), dbName, "", "", Message, ddate & " " & dtime,
                                                    cmdType, tablename, Hid, SiteID, ddate, dtime)

            Dim service As New UpdService.UpdateService()
            ' The request authenticates with the current process's Windows credentials, and the
            ' endpoint comes from the UpdateService setting.
            service.UseDefaultCredentials = True
            service.Url = SystemSettings.GetSetting("UpdateService")
            service.writeLog(xmlstr)
            service.Dispose()
        Catch ex As Exception
            ' Failures are mailed and written to the local log and are never rethrown, so a failed
            ' log write does not interrupt the caller.
            iMessage.SendErrorByMail("BelnerenWebServiceAP", ex.ToString)
            iMessage.WriteLog(ex.ToString, True, "BelnerenWebServiceAP")
        End Try
    End Sub

    ' 取得IIS Website
    Public Shared Function IIS_Load(Optional ByVal IsDisplayOldVersion As Boolean = False) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("site", GetType(String))
        DT.Columns.Add("sitename", GetType(String))
        DT.Columns.Add("sitepath", GetType(String))
        DT.Columns.Add("siteport", GetType(String))
        DT.Columns.Add("ap", GetType(String))
        DT.Columns.Add("appath", GetType(String))
        DT.Columns.Add("siteheader", GetType(String))
        DT.Clear()
        ' Walks the IIS metabase over ADSI: each child of W3SVC is treated as a site, and each
        ' child of that site's ROOT as an application.
        Dim w3svc As New System.DirectoryServices.DirectoryEntry("IIS://localhost/W3SVC")            '取得IIS服務主徑
        For Each ChildDir As System.DirectoryServices.DirectoryEntry In w3svc.Children               '取得IIS下全部的Web站台名稱
            Dim _ignorerootdir As String = "apppools,filters,info,aspnet_client,"
            ' Each name is matched with a trailing comma against the comma-terminated list, so
            ' nodes such as AppPools and Filters are skipped.
            If _ignorerootdir.ToLower.IndexOf(ChildDir.Name.ToLower + ",") = -1 Then
                Dim apppath As New DirectoryServices.DirectoryEntry("IIS://localhost/W3SVC/" + ChildDir.Name + "/ROOT")
                Dim _sitebind As Object = ChildDir.Properties("ServerBindings").Value
                Dim _sitebindheader As String = ""
                Dim _siteport As String = ""
                Dim _singlebind As String = ""
                ' Each binding reads "ip:port:host". With several bindings the host headers are
                ' joined, each followed by a comma, and only the last port is kept. For example,
                ' ":80:a.com" and ":8080:b.com" give headers "a.com,b.com," and port "8080". A
                ' single binding gives its header with no comma.
                If TypeOf (_sitebind) Is Array Then
                    For Each postheader As String In CType(_sitebind, Array)
                        _sitebindheader += postheader.Split(":"c)(2) + ","
                        _siteport = postheader.Split(":"c)(1)
                    Next
                Else
                    _singlebind = _sitebind.ToString()
                    _siteport = _singlebind.Split(":"c)(1)
                    _sitebindheader = _singlebind.Split(":"c)(2)
                End If
                Dim _sitename As Object = ChildDir.Properties("ServerComment").Value
                Dim RootDir As String = apppath.Properties("Path").Value.ToString

                ' Only application children become rows, so a site with no sub-applications adds
                ' nothing. Every row repeats its site's name, root path, port and headers.
                For Each ChildAPDir As DirectoryServices.DirectoryEntry In apppath.Children     '取得站台下全部AP
                    If _ignorerootdir.ToLower.IndexOf(ChildAPDir.Name.ToLower + ",") = -1 Then
                        Dim tmppath As String = CStr(ChildAPDir.Properties("Path").Value)                 '取得AP目錄物理位置
                        ' An application with no Path of its own is placed under the site root, so
                        ' root D:\web and name shop give D:\web\shop\. Both branches end the path
                        ' with a backslash.
                        If tmppath = "" Then
                            tmppath = RootDir + "\" + ChildAPDir.Name + "\"
                        Else
                            tmppath = tmppath + "\"
                        End If
                        Dim nr As DataRow = DT.NewRow
                        nr("site") = ChildDir.Name
                        nr("sitename") = _sitename
                        nr("sitepath") = RootDir
                        nr("siteport") = _siteport
                        nr("ap") = ChildAPDir.Name                   'AP目錄名稱
                        nr("appath") = tmppath                    'AP目錄物理位置
                        nr("siteheader") = _sitebindheader
                        DT.Rows.Add(nr)
                    End If
                Next
                apppath.Dispose()
            End If
        Next
        w3svc.Dispose()
        Return DT
    End Function

End Class
