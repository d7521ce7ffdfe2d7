Imports System.Web
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Data.SqlClient
Imports Belneren.Web.DataAccess


Namespace Utility

Public Class SystemSettings


    ''' <summary>
    ''' Returns the lexically smallest MACAddress string among WMI network adapters whose
    ''' Manufacturer is not "Microsoft"; e.g. between 00:1A:2B:3C:4D:5E and 08:00:27:00:00:01 the
    ''' first wins. The "FF:FF:FF:FF:FF:FF" starting value doubles as the not-found marker, so no
    ''' match yields "".
    ''' </summary>
    Public Shared Function GetMACAddress() As String

        Dim mc As System.Management.ManagementClass
        ' Only NotImplementedException is handled here; any other failure to open the WMI class
        ' reaches the caller.
        Try
            mc = New System.Management.ManagementClass("Win32_NetworkAdapter")
        Catch ex As NotImplementedException
            ' WMI is missing (Mono): the network cards are read through System.Net.NetworkInformation.
            Return GetNetworkCardsMACAddress()
        End Try


        Dim MACstr As String = "FF:FF:FF:FF:FF:FF"
        For Each ob As System.Management.ManagementObject In mc.GetInstances
            ' An adapter with no Manufacturer or MACAddress value throws on ToString and is
            ' skipped by the empty catch.
            Try
                If ob.Properties("Manufacturer").Value.ToString() <> "Microsoft" Then
                    Dim MACtmp As String = ob.Properties("MACAddress").Value.ToString
                    If MACstr > MACtmp Then
                        MACstr = MACtmp
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        mc.Dispose()

        If MACstr = "FF:FF:FF:FF:FF:FF" Then MACstr = ""

        Return MACstr


    End Function

    ''' <summary>
    ''' The same choice as GetMACAddress where WMI is missing: the lexically smallest MAC, written
    ''' like WMI's MACAddress ("AA:BB:CC:DD:EE:FF"), among the network cards that have one; "" if none.
    ''' </summary>
    Private Shared Function GetNetworkCardsMACAddress() As String
        Dim MACstr As String = "FF:FF:FF:FF:FF:FF"
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim address() As Byte = nic.GetPhysicalAddress().GetAddressBytes()
            If address.Length > 0 Then
                ' BitConverter gives upper-case hex pairs joined by dashes, e.g. bytes 00 1A 2B 3C
                ' 4D 5E become 00-1A-2B-3C-4D-5E and then 00:1A:2B:3C:4D:5E. Unlike the WMI path,
                ' no manufacturer filter applies here.
                Dim MACtmp As String = BitConverter.ToString(address).Replace("-", ":")
                If MACstr > MACtmp Then
                    MACstr = MACtmp
                End If
            End If
        Next

        If MACstr = "FF:FF:FF:FF:FF:FF" Then MACstr = ""

        Return MACstr
    End Function

    ''' <summary>
    ''' Returns the inner text of SystemSettings/SettingKey. A missing element is created empty and
    ''' the file saved, so reading an unknown key returns "" and adds it to the file. A key that is
    ''' not a valid XPath step throws inside the Try and also returns ""; a failure to load the file
    ''' is outside the Try and reaches the caller.
    ''' </summary>
    Public Shared Function GetSetting(ByVal SettingKey As String) As String
        Dim SettingXmlPath As String = SavePath & "xmldata/SystemSettings.xml"
        Dim settingXml As New XmlDocument
        settingXml.Load(SettingXmlPath)
        GetSetting = ""
        Try
            If settingXml.SelectSingleNode("SystemSettings/" & SettingKey) Is Nothing Then
                Dim xmlNodeSettingsKey As XmlNode = settingXml.CreateElement(SettingKey)
                ' GetSetting still holds "" at this point, so the new element is written empty.
                xmlNodeSettingsKey.InnerText = GetSetting
                settingXml.DocumentElement.AppendChild(xmlNodeSettingsKey)
                settingXml.Save(SettingXmlPath)
            Else
                GetSetting = settingXml.SelectSingleNode("SystemSettings/" & SettingKey).InnerText
            End If
        Catch ex As Exception

        End Try
        settingXml = Nothing
    End Function

    ''' <summary>
    ''' Updates the element's text or appends a new element, then saves. An error inside the Try is
    ''' swallowed and the file is still saved without the change; load and save errors reach the
    ''' caller.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal SettingKey As String, ByVal SettingValue As String)
        Dim SettingXmlPath As String = SavePath & "xmldata/SystemSettings.xml"
        Dim settingXml As New XmlDocument
        settingXml.Load(SettingXmlPath)
        Try
            If settingXml.SelectSingleNode("SystemSettings/" & SettingKey) Is Nothing Then
                Dim xmlNodeSettingsKey As XmlNode = settingXml.CreateElement(SettingKey)
                xmlNodeSettingsKey.InnerText = SettingValue
                settingXml.DocumentElement.AppendChild(xmlNodeSettingsKey)
            Else
                settingXml.SelectSingleNode("SystemSettings/" & SettingKey).InnerText = SettingValue
            End If
        Catch ex As Exception

        End Try
        settingXml.Save(SettingXmlPath)
        settingXml = Nothing
    End Sub


    Public Shared Property CookieTimeOut() As String
        Get
            Return GetSetting("cookietimeout")
        End Get
        Set(ByVal value As String)
            SaveSetting("cookietimeout", value)
        End Set
    End Property
    Public Shared Property isMultilanguage() As Boolean
        Get
            ' Only the exact text "1" reads as True; "0", "", a missing key or any other value
            ' reads as False.
            Return GetSetting("isMultilanguage") = "1"
        End Get
        Set(ByVal value As Boolean)
            SaveSetting("isMultilanguage", IIf(value, "1", "0"))
        End Set
    End Property
    Public Shared Property isSingleUserLogin() As Boolean
        Get
            Return GetSetting("singleuserlogin") = "1"
        End Get
        Set(ByVal value As Boolean)
            SaveSetting("singleuserlogin", IIf(value, "1", "0"))
        End Set
    End Property


    Public Shared Property GroupField() As String
        Get
            Return GetSetting("groupfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("groupfield", value)
        End Set
    End Property
    Public Shared Property UserField() As String
        Get
            Return GetSetting("userfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("userfield", value)
        End Set
    End Property
    Public Shared Property CompField() As String
        Get
            Return GetSetting("compfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("compfield", value)
        End Set
    End Property
    ''' <summary>
    ''' Joined to "xmldata/SystemSettings.xml" by plain concatenation, so this path must end with a
    ''' separator for the file to be found under it.
    ''' </summary>
    Private Shared ReadOnly Property SavePath() As String
        Get
            Return iXmlProvider.SavePath
        End Get
    End Property


    'Group
    Public Shared Property GroupTableName() As String
        Get
            Return GetSetting("grouptablename")
        End Get
        Set(ByVal value As String)
            SaveSetting("grouptablename", value)
        End Set
    End Property
    Public Shared Property GroupIDField() As String
        Get
            Return GetSetting("groupidfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("groupidfield", value)
        End Set
    End Property
    Public Shared Property GroupNameField() As String
        Get

            Return GetSetting("groupnamefield")
        End Get
        Set(ByVal value As String)
            SaveSetting("groupnamefield", value)
        End Set
    End Property

    'User
    Public Shared Property UserIDField() As String
        Get
            Return GetSetting("useridfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("useridfield", value)
        End Set
    End Property
    Public Shared Property UserNameField() As String
        Get
            Return GetSetting("usernamefield")
        End Get
        Set(ByVal value As String)
            SaveSetting("usernamefield", value)
        End Set
    End Property
    Public Shared Property UserPwdField() As String
        Get
            Return GetSetting("userpwdfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("userpwdfield", value)
        End Set
    End Property
    Public Shared Property UserTableName() As String
        Get
            Return GetSetting("usertablename")
        End Get
        Set(ByVal value As String)
            SaveSetting("usertablename", value)
        End Set
    End Property


    'comp
    Public Shared Property CompTableName() As String
        Get

            Return GetSetting("comptablename")
        End Get
        Set(ByVal value As String)
            SaveSetting("comptablename", value)
        End Set
    End Property
    Public Shared Property CompIDField() As String
        Get

            ' Stored under the key compcompfield, not a key matching the property name.
            Return GetSetting("compcompfield")
        End Get
        Set(ByVal value As String)
            SaveSetting("compcompfield", value)
        End Set
    End Property
    Public Shared Property CompShortNameField() As String
        Get
            Return GetSetting("compshortname")
        End Get
        Set(ByVal value As String)
            SaveSetting("compshortname", value)
        End Set
    End Property


    ''' <summary>
    ''' for selecting ddlGroup data source
    ''' </summary>
    Public Shared ReadOnly Property GroupSqlString() As String
        Get
            ' Each of the three properties reloads the file. With groupidfield gid, groupnamefield
            ' gname and grouptablename tGroup the result is "Select gid as Groupid,gname as
            ' shortName from tGroup".
            Return "Select " + GroupIDField + " as Groupid," + GroupNameField + " as shortName from " + GroupTableName
        End Get
    End Property


    'ReadOnly
    Public Shared ReadOnlyColorString As String = SystemSettings.GetSetting("readonlycolor")
    ''' <summary>
    ''' ReadOnlyColorString is read from the file when the shared fields are initialized, so a later
    ''' SaveSetting of readonlycolor does not change this value. Color.FromName gives a color with
    ''' all ARGB components zero for an empty or unknown name.
    ''' </summary>
    Public Shared ReadOnly Property ReadOnlyColor() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromName(ReadOnlyColorString)
        End Get
    End Property

    'NotAllowEmpty
    Public Shared NotAllowEmptyColorString As String = SystemSettings.GetSetting("notallowemptycolor")
    ''' <summary>
    ''' Same pattern as ReadOnlyColor, using the notallowemptycolor setting read once at
    ''' initialization.
    ''' </summary>
    Public Shared ReadOnly Property NotAllowEmptyColor() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromName(NotAllowEmptyColorString)
        End Get
    End Property

End Class
End Namespace
