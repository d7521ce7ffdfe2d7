Imports System.Linq
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Management
Imports System.Xml

''' <summary>
''' Converts strings to and from Base64 DES ciphertext. The one-argument overloads use the shared
''' key. The two-argument overloads build the key from a caller string. Text only decodes with the
''' overload and key string that encoded it.
''' </summary>
Public Class EnOrDecCode
#Region "Memvar"
    ''' <summary>
    ''' Key for the one-argument overloads. DES requires exactly 8 key bytes.
    ''' </summary>
    Private Shared key As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
    ''' <summary>
    ''' IV shared by all four methods, including the keyed overloads. With a fixed key and IV, the
    ''' same plaintext always yields the same Base64 text.
    ''' </summary>
    Private Shared IV As Byte() = {8, 7, 6, 5, 4, 3, 2, 1}
#End Region
#Region "Interface"
    ''' <summary>
    ''' The string becomes UTF-8 bytes, then DES ciphertext (CBC mode with PKCS7 padding, the
    ''' provider defaults), then Base64. For example "abc" is 3 bytes, padded to one 8-byte block,
    ''' giving 8 cipher bytes and 12 Base64 characters. An empty string still yields one full
    ''' padding block, so the result is never empty.
    ''' </summary>
    Public Shared Function StringEnCode(stringToEncrypt As String) As String
        Try
            Dim des As DESCryptoServiceProvider
            des = New DESCryptoServiceProvider()
            Dim inputByteArray As Byte()
            inputByteArray = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            des.Key = key
            des.IV = IV
            Dim ct As ICryptoTransform
            ct = des.CreateDecryptor
            ' The encryptor receives key and IV directly. The CryptoStream writes ciphertext into
            ' ms as plaintext is written into it.
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Pads and emits the last block. Without it the trailing block would be missing from
            ' ms and decoding would fail.
            cs.FlushFinalBlock()
            Dim ret As String
            ' Base64 makes the binary ciphertext storable as text, for example as an XML element
            ' value in the settings file.
            ret = Convert.ToBase64String(ms.ToArray)
            Return ret
        Catch ex As Exception
            ' Rethrows with the original stack trace. A null input fails in Encoding.GetBytes and
            ' reaches the caller here.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same pipeline, but the key is the first 8 characters of SEncryptionKey. ASCIIEncoding.UTF8
    ''' is simply Encoding.UTF8, so the characters are UTF-8 encoded. "abcdefghij" uses "abcdefgh".
    ''' "abc" gives only 3 bytes, and a key whose first 8 characters include non-ASCII ones gives
    ''' more than 8 bytes. DES rejects both lengths when CreateEncryptor runs.
    ''' </summary>
    Public Shared Function StringEnCode(stringToEncrypt As String, SEncryptionKey As String) As String
        Try
            Dim keyBytes As Byte() = System.Text.ASCIIEncoding.UTF8.GetBytes(Left(SEncryptionKey, 8))
            Dim des As DESCryptoServiceProvider
            des = New DESCryptoServiceProvider()
            Dim inputByteArray As Byte()
            inputByteArray = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            ' Unlike the one-argument overload, the provider's own Key and IV are never set. Only
            ' the values passed here matter.
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(keyBytes, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim ret As String
            ret = Convert.ToBase64String(ms.ToArray)
            Return ret
        Catch ex As Exception
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Inverse of the one-argument StringEnCode: Base64 to bytes, DES decrypt with the shared key
    ''' and IV, then UTF-8 to string. Text that is not valid Base64 throws FormatException.
    ''' Ciphertext made with another key, or damaged, normally fails the padding check at
    ''' FlushFinalBlock. Both exceptions are rethrown to the caller.
    ''' </summary>
    Public Shared Function StringDecCode(stringToDecrypt As String) As String
        Dim inputByteArray As Byte() = New Byte((stringToDecrypt.Length())) {}
        Try
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            Dim ms As New MemoryStream()
            ' Decryptor in write mode: ciphertext goes in and plaintext collects in ms.
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Removes the PKCS7 padding, so the result has the original byte length, e.g. 3 bytes
            ' for "abc".
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding
            encoding = System.Text.Encoding.UTF8
            Dim ret As String
            ret = encoding.GetString(ms.ToArray())
            Return ret
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Inverse of the keyed StringEnCode. sEncryptionKey must give the same first 8 characters used
    ''' when encoding, and is subject to the same 8-byte key rule.
    ''' </summary>
    Public Shared Function StringDecCode(stringToDecrypt As String, sEncryptionKey As String) As String
        Dim inputByteArray As Byte() = New Byte((stringToDecrypt.Length())) {}
        Try
            Dim keyBytes As Byte() = System.Text.ASCIIEncoding.UTF8.GetBytes(Left(sEncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(keyBytes, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding
            encoding = System.Text.Encoding.UTF8
            Dim ret As String
            ret = encoding.GetString(ms.ToArray())
            Return ret
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region
End Class

''' <summary>
''' Application settings, read from and written to Settings/SystemSettings.xml under the program
''' directory. Also provides working directories, a daily error log and machine identifiers. Every
''' property call reloads the XML file.
''' </summary>
Public Class SystemSettings
    Public Shared ReadOnly Property SavePath() As String
        Get
            ' Ensures a trailing separator so callers can append file names by plain
            ' concatenation. For example "C:\App" becomes "C:\App/"; Windows file APIs accept the
            ' mixed separators.
            Dim spath As String = My.Application.Info.DirectoryPath
            If Not spath.EndsWith("/") And Not spath.EndsWith("\") Then
                spath &= "/"
            End If
            Return spath
        End Get
    End Property
    Public Shared ReadOnly Property PathWatcher() As String
        Get
            ' Reading this property creates the Watcher directory as a side effect if it is
            ' missing. The result ends with a separator, like SavePath.
            Dim uploadpath As String = Path.Combine(SavePath, "Watcher")
            If Not Directory.Exists(uploadpath) Then
                Directory.CreateDirectory(uploadpath)
            End If
            If Not uploadpath.EndsWith("/") And Not uploadpath.EndsWith("\") Then
                uploadpath &= "/"
            End If
            Return uploadpath
        End Get
    End Property
    Public Shared ReadOnly Property PathPlanning() As String
        Get
            ' Same pattern as PathWatcher, for the Planning directory.
            Dim planpath As String = Path.Combine(SavePath, "Planning")
            If Not Directory.Exists(planpath) Then
                Directory.CreateDirectory(planpath)
            End If
            If Not planpath.EndsWith("/") And Not planpath.EndsWith("\") Then
                planpath &= "/"
            End If
            Return planpath
        End Get
    End Property
    ''' <summary>
    ''' Loads the whole file on each call; there is no cache. The XPath "SystemSettings/&lt;key&gt;"
    ''' selects a child element of the root by exact, case-sensitive name. A missing element makes
    ''' SelectSingleNode return Nothing, and the resulting exception is swallowed, so the result is
    ''' "". A missing or malformed file throws from Load, outside the Try.
    ''' </summary>
    Public Shared Function GetSetting(SettingKey As String) As String
        Dim configpath As String = SavePath & "Settings/SystemSettings.xml"
        Dim configxml As New XmlDocument
        configxml.Load(configpath)
        Dim settingValue As String = ""
        Try
            settingValue = configxml.SelectSingleNode("SystemSettings/" & SettingKey).InnerText
        Catch ex As Exception
        End Try
        configxml = Nothing
        Return settingValue
    End Function
    ''' <summary>
    ''' Load, change, save. It only updates existing elements: for an unknown key the exception is
    ''' rethrown before Save, so the file is left unchanged. Every key written must already exist in
    ''' the file.
    ''' </summary>
    Public Shared Sub SaveSetting(SettingKey As String, SettingValue As String)
        Dim configpath As String = SavePath & "Settings/SystemSettings.xml"
        Dim configxml As New XmlDocument
        configxml.Load(configpath)
        Try
            configxml.SelectSingleNode("SystemSettings/" & SettingKey).InnerText = SettingValue
        Catch ex As Exception
            Throw
        End Try
        configxml.Save(configpath)
        configxml = Nothing
    End Sub

    ''' <summary>
    ''' Shared field initializers run once, when the class is first used. Later edits to these
    ''' colour values in the file are not seen until restart. If the file cannot be loaded at that
    ''' moment, the class fails to initialise.
    ''' </summary>
    Public Shared ReadOnlyColorString As String = GetSetting("readonlycolor")
    Public Shared NotAllowEmptyColorString As String = GetSetting("notallowemptycolor")

    Public Shared ReadOnly Property ReadOnlyColor As System.Drawing.Color
        Get
            ' Color.FromName does not throw for an unrecognised or empty name. It returns a colour
            ' that is not a known colour.
            Return Drawing.Color.FromName(ReadOnlyColorString)
        End Get
    End Property

    Public Shared ReadOnly Property NotAllowEmptyColor As System.Drawing.Color
        Get
            Return Drawing.Color.FromName(NotAllowEmptyColorString)
        End Get
    End Property

    Public Shared Property LanguageType As iLanguageType
        Get
            ' Mapping: "CN" gives simplified Chinese, "TW" traditional Chinese, and anything else,
            ' including a missing element, gives English. The file may be loaded twice here.
            If GetSetting("LanguageType") = "CN" Then
                Return iLanguageType.ChineseSimplifed
            ElseIf GetSetting("LanguageType") = "TW" Then
                Return iLanguageType.ChineseTraditional
            Else
                Return iLanguageType.EngLish
            End If
        End Get
        Set(value As iLanguageType)
            ' A value outside these three members writes nothing.
            Select Case value
                Case iLanguageType.ChineseSimplifed
                    SaveSetting("LanguageType", "CN")
                Case iLanguageType.ChineseTraditional
                    SaveSetting("LanguageType", "TW")
                Case iLanguageType.EngLish
                    SaveSetting("LanguageType", "EN")
            End Select
        End Set
    End Property
    Public Shared Property LoginPassword As String
        Get
            ' An empty stored value means no password and is returned without decoding. The setter
            ' encodes even "", storing 12 Base64 characters, which this getter decodes back to "".
            Dim tempStr As String = GetSetting("LoginPassword")
            If tempStr = "" Then Return ""
            Return EnOrDecCode.StringDecCode(tempStr)
        End Get
        Set(value As String)
            ' Stored encoded with the shared default key, so only the one-argument StringDecCode
            ' reads it back.
            value = EnOrDecCode.StringEnCode(value)
            SaveSetting("LoginPassword", value)
        End Set
    End Property

    ''' <summary>
    ''' This and the following properties are pass-throughs. The element name is the key, and the
    ''' value is stored and returned as text without validation, so callers parse numbers and flags
    ''' themselves.
    ''' </summary>
    Public Shared Property BPPathTBX() As String
        Get
            Return GetSetting("BPPathTBX")
        End Get
        Set(value As String)
            SaveSetting("BPPathTBX", value)
        End Set
    End Property
    Public Shared Property AutoBackUp() As String
        Get
            Return GetSetting("AutoBackUp")
        End Get
        Set(value As String)
            SaveSetting("AutoBackUp", value)
        End Set
    End Property

    Public Shared Property Bath() As String
        Get
            Return GetSetting("Bath")
        End Get
        Set(value As String)
            SaveSetting("Bath", value)
        End Set
    End Property

    Public Shared Property nupEveryDay() As String
        Get
            Return GetSetting("nupEveryDay")
        End Get
        Set(value As String)
            SaveSetting("nupEveryDay", value)
        End Set
    End Property
    Public Shared Property CboHorS() As String
        Get
            Return GetSetting("CboHorS")
        End Get
        Set(value As String)
            SaveSetting("CboHorS", value)
        End Set
    End Property
    Public Shared Property Week1() As String
        Get
            Return GetSetting("Week1")
        End Get
        Set(value As String)
            SaveSetting("Week1", value)
        End Set
    End Property
    Public Shared Property Week2() As String
        Get
            Return GetSetting("Week2")
        End Get
        Set(value As String)
            SaveSetting("Week2", value)
        End Set
    End Property
    Public Shared Property Week3() As String
        Get
            Return GetSetting("Week3")
        End Get
        Set(value As String)
            SaveSetting("Week3", value)
        End Set
    End Property
    Public Shared Property Week4() As String
        Get
            Return GetSetting("Week4")
        End Get
        Set(value As String)
            SaveSetting("Week4", value)
        End Set
    End Property
    Public Shared Property Week5() As String
        Get
            Return GetSetting("Week5")
        End Get
        Set(value As String)
            SaveSetting("Week5", value)
        End Set
    End Property
    Public Shared Property Week6() As String
        Get
            Return GetSetting("Week6")
        End Get
        Set(value As String)
            SaveSetting("Week6", value)
        End Set
    End Property
    Public Shared Property Week7() As String
        Get
            Return GetSetting("Week7")
        End Get
        Set(value As String)
            SaveSetting("Week7", value)
        End Set
    End Property
    Public Shared Property nupEveryWeekHour() As String
        Get
            Return GetSetting("nupEveryWeekHour")
        End Get
        Set(value As String)
            SaveSetting("nupEveryWeekHour", value)
        End Set
    End Property

    Public Shared Property nupEveryMonth() As String
        Get
            Return GetSetting("nupEveryMonth")
        End Get
        Set(value As String)
            SaveSetting("nupEveryMonth", value)
        End Set
    End Property

    Public Shared Property nupEveryMonthHour() As String
        Get
            Return GetSetting("nupEveryMonthHour")
        End Get
        Set(value As String)
            SaveSetting("nupEveryMonthHour", value)
        End Set
    End Property

    ''' <summary>
    ''' The element name is lowercase "holds", unlike the property name. Because XPath matching is
    ''' case-sensitive, the file must use that spelling.
    ''' </summary>
    Public Shared Property Holds() As String
        Get
            Return GetSetting("holds")
        End Get
        Set(value As String)
            SaveSetting("holds", value)
        End Set
    End Property

    Public Shared Property ActivateCHK() As String
        Get
            Return GetSetting("ActivateCHK")
        End Get
        Set(value As String)
            SaveSetting("ActivateCHK", value)
        End Set
    End Property

    Public Shared Property UpdateCHK() As String
        Get
            Return GetSetting("UpdateCHK")
        End Get
        Set(value As String)
            SaveSetting("UpdateCHK", value)
        End Set
    End Property

    Public Shared Property NewCHK() As String
        Get
            Return GetSetting("NewCHK")
        End Get
        Set(value As String)
            SaveSetting("NewCHK", value)
        End Set
    End Property
    Public Shared Property EvDayOrEvmonth() As String
        Get
            Return GetSetting("EvDayOrEvmonth")
        End Get
        Set(value As String)
            SaveSetting("EvDayOrEvmonth", value)
        End Set
    End Property
    Public Shared Property EvDayTBX() As String
        Get
            Return GetSetting("EvDayTBX")
        End Get
        Set(value As String)
            SaveSetting("EvDayTBX", value)
        End Set
    End Property
    Public Shared Property EvMonthTBX() As String
        Get
            Return GetSetting("EvMonthTBX")
        End Get
        Set(value As String)
            SaveSetting("EvMonthTBX", value)
        End Set
    End Property
    Public Shared Property xEvDayOrEvmonth() As String
        Get
            Return GetSetting("xEvDayOrEvmonth")
        End Get
        Set(value As String)
            SaveSetting("xEvDayOrEvmonth", value)
        End Set
    End Property
    Public Shared Property xEvDayTBX() As String
        Get
            Return GetSetting("xEvDayTBX")
        End Get
        Set(value As String)
            SaveSetting("xEvDayTBX", value)
        End Set
    End Property
    Public Shared Property xEvMonthTBX() As String
        Get
            Return GetSetting("xEvMonthTBX")
        End Get
        Set(value As String)
            SaveSetting("xEvMonthTBX", value)
        End Set
    End Property
    Public Shared Property nEvDayOrEvmonth() As String
        Get
            Return GetSetting("nEvDayOrEvmonth")
        End Get
        Set(value As String)
            SaveSetting("nEvDayOrEvmonth", value)
        End Set
    End Property
    Public Shared Property nEvDayTBX() As String
        Get
            Return GetSetting("nEvDayTBX")
        End Get
        Set(value As String)
            SaveSetting("nEvDayTBX", value)
        End Set
    End Property
    Public Shared Property nEvMonthTBX() As String
        Get
            Return GetSetting("nEvMonthTBX")
        End Get
        Set(value As String)
            SaveSetting("nEvMonthTBX", value)
        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so the property is Object. The setter's value is converted to
    ''' String when passed to SaveSetting.
    ''' </summary>
    Public Shared Property BackupNameTV
        Get
            Return GetSetting("BackupNameTV")
        End Get
        Set(value)
            SaveSetting("BackupNameTV", value)
        End Set
    End Property

    Public Shared Property MachineID
        Get
            Return GetSetting("MachineID")
        End Get
        Set(value)
            SaveSetting("MachineID", value)
        End Set
    End Property
    Public Shared Property UpdateService
        Get
            Return GetSetting("UpdateService")
        End Get
        Set(value)
            SaveSetting("UpdateService", value)
        End Set
    End Property

    Public Shared Property sourceServerName
        Get
            Return GetSetting("sourceServerName")
        End Get
        Set(value)
            SaveSetting("sourceServerName", value)
        End Set
    End Property

    Public Shared Property sourceDbName
        Get
            Return GetSetting("sourceDbName")
        End Get
        Set(value)
            SaveSetting("sourceDbName", value)
        End Set
    End Property
    Public Shared Property sourceUserID
        Get
            Return GetSetting("sourceUserID")
        End Get
        Set(value)
            SaveSetting("sourceUserID", value)
        End Set
    End Property
    ''' <summary>
    ''' Stored and returned exactly as written, without the encoding that LoginPassword applies.
    ''' </summary>
    Public Shared Property sourcePwd
        Get
            Return GetSetting("sourcePwd")
        End Get
        Set(value)
            SaveSetting("sourcePwd", value)
        End Set
    End Property

    Public Shared Property sourcePort
        Get
            Return GetSetting("sourcePort")
        End Get
        Set(value)
            SaveSetting("sourcePort", value)
        End Set
    End Property
    Public Shared Property descServerName
        Get
            Return GetSetting("descServerName")
        End Get
        Set(value)
            SaveSetting("descServerName", value)
        End Set
    End Property
    Public Shared Property descUserID
        Get
            Return GetSetting("descUserID")
        End Get
        Set(value)
            SaveSetting("descUserID", value)
        End Set
    End Property
    ''' <summary>
    ''' Same handling as sourcePwd: no encoding is applied to the stored value.
    ''' </summary>
    Public Shared Property descPwd
        Get
            Return GetSetting("descPwd")
        End Get
        Set(value)
            SaveSetting("descPwd", value)
        End Set
    End Property

    Public Shared Property descPort
        Get
            Return GetSetting("descPort")
        End Get
        Set(value)
            SaveSetting("descPort", value)
        End Set
    End Property
    Public Shared Property setupPathPgsql
        Get
            Return GetSetting("setupPathPgsql")
        End Get
        Set(value)
            SaveSetting("setupPathPgsql", value)
        End Set
    End Property
    Public Shared Property standardDbName
        Get
            Return GetSetting("standardDbName")
        End Get
        Set(value)
            SaveSetting("standardDbName", value)
        End Set
    End Property
    Public Shared Property HoldNums
        Get
            Return GetSetting("HoldNums")
        End Get
        Set(value)
            SaveSetting("HoldNums", value)
        End Set
    End Property
    Public Shared Property RARSetupPath
        Get
            Return GetSetting("RARSetupPath")
        End Get
        Set(value)
            SaveSetting("RARSetupPath", value)
        End Set
    End Property

    Public Shared Property SourcePath
        Get
            Return GetSetting("SourcePath")
        End Get
        Set(value)
            SaveSetting("SourcePath", value)
        End Set
    End Property

    Public Shared Property UploadTimer
        Get
            Return GetSetting("UploadTimer")
        End Get
        Set(value)
            SaveSetting("UploadTimer", value)
        End Set
    End Property

    Public Shared Property PlanTimer
        Get
            Return GetSetting("PlanTimer")
        End Get
        Set(value)
            SaveSetting("PlanTimer", value)
        End Set
    End Property

    Public Shared Property UpdateTimer
        Get
            Return GetSetting("UpdateTimer")
        End Get
        Set(value)
            SaveSetting("UpdateTimer", value)
        End Set
    End Property

    ''' <summary>
    ''' One log file per calendar day, named from the yyyyMMdd pattern in the program directory.
    ''' FileMode.Append creates the file when missing. Each entry is a separator line, a timestamp,
    ''' the message and another separator. WriteLine adds one more line break, leaving a blank line
    ''' between entries. FileShare.Write lets other writers open the file at the same time.
    ''' </summary>
    Public Shared Sub ErrMsgLog(err As String)
        Dim logFile As String = SavePath & Now().ToString("yyyyMMdd") & ".log"
        Dim file As New FileStream(logFile, FileMode.Append, FileAccess.Write, FileShare.Write)
        Dim sw As New StreamWriter(file)
        Dim logstr As String = "****************************************************************************************************" & vbNewLine
        logstr &= Now().ToString & ":" & vbNewLine
        logstr &= err.ToString() & vbNewLine
        logstr &= "****************************************************************************************************" & vbNewLine
        sw.WriteLine(logstr)
        ' Closing the writer flushes its buffered text to the file.
        sw.Close()
        file.Close()
    End Sub
    ''' <summary>
    ''' Queries WMI adapter configurations and returns the MAC address of an IP-enabled adapter,
    ''' choosing the smallest one by ordinal string comparison. This makes the choice independent of
    ''' enumeration order. For example "00:1A:..." beats "0A:..." because the second character '0'
    ''' sorts before 'A'. If no adapter qualifies, the result is "".
    ''' </summary>
    Public Shared Function GetMACAddress() As String
        Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim adpters As ManagementObjectCollection = mc.GetInstances()

        Dim MacAdress1 As String
        Dim mo As ManagementObject
        ' Starting value that any real address compares at or below; it doubles as the "none
        ' found" marker.
        Dim MacAdress As String = "FF:FF:FF:FF:FF:FF"
        For Each mo In adpters
            Try
                ' Convert.ToBoolean returns False for a null value. An adapter with no MACAddress
                ' value throws on ToString, is caught below and skipped.
                If (System.Convert.ToBoolean(mo.Properties("IPEnabled").Value)) Then
                    MacAdress1 = mo.Properties("MACAddress").Value.ToString()
                    If MacAdress > MacAdress1 Then
                        MacAdress = MacAdress1
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
        mc.Dispose()
        ' Finding no usable adapter leaves the starting value in place, which is reported as "".
        If Not MacAdress = "FF:FF:FF:FF:FF:FF" Then
            Return MacAdress
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the Model text of the first disk drive, in WMI enumeration order, whose Model can be
    ''' read; otherwise "". The model is shared by identical drives, so it does not single out one
    ''' disk.
    ''' </summary>
    Public Shared Function GetHardID() As String
        Dim mc As New ManagementClass("Win32_DiskDrive")
        Dim ObjMC As ManagementObjectCollection = mc.GetInstances()
        For Each mo As ManagementObject In ObjMC
            Try
                Dim model As String = mo.Properties("Model").Value.ToString()
                ObjMC.Dispose()
                mc.Dispose()
                Return model
            Catch ex As Exception

            End Try
        Next
        mc.Dispose()
        Return ""
    End Function

    ''' <summary>
    ''' Builds XML fragments, one macsystemsetting element per child element of the settings root,
    ''' with no enclosing root. Comments and text nodes have Attributes = Nothing and are skipped.
    ''' For example &lt;LanguageType Name="Language"&gt;CN&lt;/LanguageType&gt; with macid "M1"
    ''' yields "
    ''' &lt;macsystemsetting&gt;&lt;macid&gt;M1&lt;/macid&gt;&lt;fkey&gt;LanguageType&lt;/fkey&gt;&lt;fname&gt;Language&lt;/fname&gt;&lt;fvalue&gt;CN&lt;/fvalue&gt;&lt;/macsystemsetting&gt;".
    ''' Values are raw file text, so LoginPassword appears in its encoded form.
    ''' </summary>
    Public Shared Function getSelfInfo(macid As String)
        Dim templatestr As String = " <macsystemsetting><macid>{0}</macid><fkey>{1}</fkey><fname>{2}</fname><fvalue>{3}</fvalue></macsystemsetting>"
        Dim sb As New StringBuilder
        Dim configpath As String = SavePath & "Settings/SystemSettings.xml"
        Dim configxml As New XmlDocument
        configxml.Load(configpath)
        ' The root must be named SystemSettings. Otherwise root is Nothing and the loop throws.
        Dim root As XmlNode = configxml.SelectSingleNode("SystemSettings")
        Dim fname As String
        Dim i As Int32
        For Each node As XmlNode In root.ChildNodes
            If IsNothing(node.Attributes) Then
                Continue For
            End If
            fname = ""
            ' The optional Name attribute supplies fname; without it, fname stays "".
            If Not IsNothing(node.Attributes("Name")) Then
                fname = node.Attributes("Name").InnerText
            End If
            If node.Name = "LanguageType" Then
                i = i + 1
            End If
            ' macid, fname and the value are XML-escaped. node.Name is inserted as is, since XML
            ' element names cannot contain characters that need escaping.
            sb.Append(String.Format(templatestr, System.Security.SecurityElement.Escape(macid), node.Name, System.Security.SecurityElement.Escape(fname), System.Security.SecurityElement.Escape(node.InnerText)))
        Next

        Return sb.ToString
    End Function

End Class
