Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Management

''' <summary>
''' Keeps product setup and licence details in three registry locations through shared members: a
''' key under ClassesRoot, a key under the current user's hive and the main key under ClassesRoot.
''' Instances instead hold a DataSet of product and project tables that is loaded from and saved to
''' XML files under SystemSettings.SavePath. Shared members need no instance, because the static
''' constructor opens the keys before first use.
''' </summary>
Public Class DataSchema
    ''' <summary>
    ''' DataSet named "aplist"; GetDataSchemaAndData builds its table schemas and SaveXml writes
    ''' them out.
    ''' </summary>
    Private ds As New DataSet("aplist")


    ''' <summary>
    ''' The static constructor opens this writable. It stays Nothing when the key is missing or
    ''' cannot be opened, and AddProduct and ActivateProduct create it on demand.
    ''' </summary>
    Public Shared VirRegKeyUser As RegistryKey
    Public Shared VirRegKeyRoot As RegistryKey


    ''' <summary>
    ''' Main product key; the version, path, licence and customer properties read and write here and
    ''' throw if it is Nothing.
    ''' </summary>
    Public Shared RegKeyRoot As RegistryKey

    ''' <summary>
    ''' True when at least one of the three keys could not be opened during type initialization.
    ''' </summary>
    Public Shared IsCopy As Boolean = False
    ''' <summary>
    ''' True when the ProductID subkey of the main key has no readable ProductCode value.
    ''' </summary>
    Public Shared FirstRun As Boolean = False
    Private Shared VirRootString As String = "Originality Information Service"
    Private Shared VirUserString As String = "SOFTWARE\\Originality Information Service"
    Private Shared RootString As String = "System.Runtime.Software.Management.Web"
    ''' <summary>
    ''' Default product code. It is the subkey name the getters use when no code is given and the
    ''' first product that CreateRegKey registers. IsActivated can overwrite it.
    ''' </summary>
    Public Shared ProductID As String = "BELNEREN.WEB"
    Public Shared iMainVersion As String = "adv"
    Public Shared iVersion As String = "6.0"
    ''' <summary>
    ''' CreateRegKey and ActivateProduct write this as CustID into each root key.
    ''' </summary>
    Public Shared iCustid As String = " "

    ''' <summary>
    ''' Runs once before any shared member is used. Each registry open is wrapped, so a missing key
    ''' or denied access leaves the field Nothing instead of failing type initialization.
    ''' </summary>
    Shared Sub New()
        Dim ProductCode
        Try
            ' OpenSubKey returns Nothing for a missing key, so the chained call throws and the
            ' catch leaves the untyped ProductCode at Nothing. ToString on an absent value throws
            ' the same way.
            ProductCode = Registry.ClassesRoot.OpenSubKey(RootString & "\\" & ProductID, True).GetValue("ProductCode").ToString
        Catch ex As Exception
        End Try
        If ProductCode Is Nothing Then
            FirstRun = True
        Else
            FirstRun = False
        End If
        Try
            VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
        Catch ex As Exception
        End Try
        Try
            VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
        Catch ex As Exception
        End Try
        Try
            RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
        Catch ex As Exception
        End Try
        ' Example: if only the main key exists, the two other fields are Nothing and IsCopy
        ' becomes True.
        If RegKeyRoot Is Nothing Or VirRegKeyRoot Is Nothing Or VirRegKeyUser Is Nothing Then
            IsCopy = True
        Else
            IsCopy = False
        End If
    End Sub

    ''' <summary>
    ''' Writes a fresh set of default values under each key whose field is currently Nothing; keys
    ''' that are already open are left untouched.
    ''' </summary>
    Public Shared Sub CreateRegKey()
        If VirRegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, VirRegKeyRoot, VirRootString)
        End If
        If VirRegKeyUser Is Nothing Then
            CreateRegKey(Registry.CurrentUser, VirRegKeyUser, VirUserString)
        End If
        If RegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, RegKeyRoot, RootString)
        End If
    End Sub
    ''' <summary>
    ''' 创建产品注册表
    ''' </summary>
    ''' <param name="KeyType">1是Root路径，2是User路径，3是ClassRoot路径</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateRegKey(ByVal KeyType As String)
        ' KeyType "1" selects the ClassesRoot copy, "2" the current-user copy and "3" the main
        ' key, and any other value does nothing. The chosen key is rewritten with defaults even if
        ' it already exists, because CreateSubKey opens an existing key and SetValue overwrites.
        If KeyType = "1" Then
            CreateRegKey(Registry.ClassesRoot, VirRegKeyRoot, VirRootString)
            ' The field is passed ByVal to the three-argument overload, so the key created there
            ' is not stored in it; reopening it writable fills the field.
            Try
                VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
            Catch ex As Exception
            End Try
        End If
        If KeyType = "2" Then
            CreateRegKey(Registry.CurrentUser, VirRegKeyUser, VirUserString)
            Try
                VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
            Catch ex As Exception
            End Try
        End If
        If KeyType = "3" Then
            CreateRegKey(Registry.ClassesRoot, RegKeyRoot, RootString)
            Try
                RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates KeyString under OriReadReg, or opens it if present, and overwrites the defaults.
    ''' These are the customer ID, MAC address and hardware ID from SystemSettings, the version and
    ''' edition fields, UpdateVersion "0", manager and web-service version "1.0" and the manager
    ''' path. It then registers ProductID as an unactivated product.
    ''' </summary>
    Public Shared Sub CreateRegKey(ByVal OriReadReg As RegistryKey, ByVal descReadReg As RegistryKey, ByVal KeyString As String)
        ' descReadReg is a local copy, so the handle created here does not reach the caller's
        ' variable.
        descReadReg = OriReadReg.CreateSubKey(KeyString, RegistryKeyPermissionCheck.ReadWriteSubTree)
        descReadReg.SetValue("CustID", iCustid)
        descReadReg.SetValue("MacAddress", SystemSettings.GetMACAddress())
        descReadReg.SetValue("HardID", SystemSettings.GetHardID())
        '注册表版本
        descReadReg.SetValue("Version", iVersion)
        descReadReg.SetValue("MainVersion", iMainVersion)
        descReadReg.SetValue("UpdateVersion", "0")
        descReadReg.SetValue("Passward", iVersion)
        '管理软件版本号
        descReadReg.SetValue("ManagerVersion", "1.0")
        '管理软件的运行路径
        descReadReg.SetValue("ManagerPath", RunPath)
        '网站版本号
        descReadReg.SetValue("WebServiceVersion", "1.0")
        '添加第一个产品
        AddProduct(descReadReg, ProductID, "", iVersion, ProductID, "")
    End Sub

    ''' <summary>
    ''' Writes the same product entry into all three locations in turn, opening each key if its
    ''' field is Nothing and creating it with defaults if opening also fails. Creating a missing
    ''' root key registers ProductID first, so that entry exists before the requested one.
    ''' </summary>
    Public Shared Sub AddProduct(ByVal ProductCode As String, ByVal ProductNo As String, ByVal ProductVersion As String, ByVal ProductNameCN As String, Optional ByVal ProductNoOrignal As String = "", Optional ByVal LicenseData As String = "")
        '添加到虚拟用户的Root信息
        If VirRegKeyRoot Is Nothing Then
            Try
                VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
            Catch ex As Exception
            End Try
        End If
        If VirRegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, VirRegKeyRoot, VirRootString)
            ' The reopen is needed because CreateRegKey cannot assign the field. Unlike the open
            ' above, it is not wrapped, so an access failure propagates and the later locations
            ' are not written.
            VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
        End If
        AddProduct(VirRegKeyRoot, ProductCode, ProductNo, ProductVersion, ProductNameCN, ProductNoOrignal, LicenseData)
        '添加到虚拟用户的User信息
        If VirRegKeyUser Is Nothing Then
            Try
                VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
            Catch ex As Exception
            End Try
        End If
        If VirRegKeyUser Is Nothing Then
            CreateRegKey(Registry.CurrentUser, VirRegKeyUser, VirUserString)
            VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
        End If
        AddProduct(VirRegKeyUser, ProductCode, ProductNo, ProductVersion, ProductNameCN, ProductNoOrignal, LicenseData)
        '添加到正式的ClassRoot
        If RegKeyRoot Is Nothing Then
            Try
                RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
            Catch ex As Exception
            End Try
        End If
        If RegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, RegKeyRoot, RootString)
            RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
        End If
        AddProduct(RegKeyRoot, ProductCode, ProductNo, ProductVersion, ProductNameCN, ProductNoOrignal, LicenseData)
    End Sub
    ''' <summary>
    ''' Creates or opens the ProductCode subkey under ReadReg and overwrites every field. Re-adding
    ''' an existing product therefore resets SetupDate to today and clears UpdateDate.
    ''' </summary>
    Public Shared Sub AddProduct(ByVal ReadReg As RegistryKey, ByVal ProductCode As String, ByVal ProductNo As String, ByVal ProductVersion As String, ByVal ProductNameCN As String, Optional ByVal ProductNoOrignal As String = "", Optional ByVal LicenseData As String = "") '最后注册的软件
        Dim ProductRegKey As RegistryKey
        '应用程序注册表
        ProductRegKey = ReadReg.CreateSubKey(ProductCode, RegistryKeyPermissionCheck.ReadWriteSubTree)
        ProductRegKey.SetValue("ProductCode", ProductCode)
        ProductRegKey.SetValue("ProductNo", ProductNo)
        ProductRegKey.SetValue("ProductNoOrignal", ProductNoOrignal)
        ProductRegKey.SetValue("ProductVersion", ProductVersion)
        ProductRegKey.SetValue("LicenseData", LicenseData)
        ' The flag is "1" exactly when LicenseData is non-empty; for example, "" gives "0" here
        ' and an empty ActivateDate below.
        ProductRegKey.SetValue("IsActivated", IIf(LicenseData = "", "0", "1"))
        ProductRegKey.SetValue("ProductVersionMain", ProductVersion)
        ' Dates are stored as text in the current culture's short date format.
        ProductRegKey.SetValue("SetupDate", DateAndTime.Now.ToShortDateString)
        ProductRegKey.SetValue("ActivateDate", IIf(LicenseData <> "", DateAndTime.Now.ToShortDateString, ""))
        ProductRegKey.SetValue("UpdateDate", "")
    End Sub

    ''' <summary>
    ''' 注册产品
    ''' </summary>
    ''' <param name="ProductCode"></param>
    ''' <param name="ProductNo"></param>
    ''' <param name="ProductVersion"></param>
    ''' <param name="LicenseData"></param>
    ''' <remarks></remarks>
    Public Shared Sub ActivateProduct(ByVal ProductCode As String, ByVal ProductNo As String, ByVal ProductVersion As String, ByVal LicenseData As String, ByVal ProductNoOrignal As String)
        '添加到虚拟用户的Root信息
        If VirRegKeyRoot Is Nothing Then
            Try
                VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
            Catch ex As Exception
            End Try
        End If
        If VirRegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, VirRegKeyRoot, VirRootString)
            VirRegKeyRoot = Registry.ClassesRoot.OpenSubKey(VirRootString, True)
        End If
        ActivateProduct(VirRegKeyRoot, ProductCode, ProductNo, ProductVersion, LicenseData, ProductNoOrignal)
        '添加到虚拟用户的User信息
        If VirRegKeyUser Is Nothing Then
            Try
                VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
            Catch ex As Exception
            End Try
        End If
        If VirRegKeyUser Is Nothing Then
            CreateRegKey(Registry.CurrentUser, VirRegKeyUser, VirUserString)
            VirRegKeyUser = Registry.CurrentUser.OpenSubKey(VirUserString, True)
        End If
        ActivateProduct(VirRegKeyUser, ProductCode, ProductNo, ProductVersion, LicenseData, ProductNoOrignal)
        '添加到正式的ClassRoot
        If RegKeyRoot Is Nothing Then
            Try
                RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
            Catch ex As Exception
            End Try
        End If
        If RegKeyRoot Is Nothing Then
            CreateRegKey(Registry.ClassesRoot, RegKeyRoot, RootString)
            RegKeyRoot = Registry.ClassesRoot.OpenSubKey(RootString, True)
        End If
        ActivateProduct(RegKeyRoot, ProductCode, ProductNo, ProductVersion, LicenseData, ProductNoOrignal)
    End Sub


    ''' <summary>
    ''' Besides the product subkey, overwrites CustID and the root's MainVersion with
    ''' ProductVersion. On the main key, MainVersion then reads Advance only when ProductVersion is
    ''' "adv".
    ''' </summary>
    Public Shared Sub ActivateProduct(ByVal ReadReg As RegistryKey, ByVal ProductCode As String, ByVal ProductNo As String, ByVal ProductVersion As String, ByVal LicenseData As String, ByVal ProductNoOrignal As String) '最后注册的软件
        Dim ProductRegKey As RegistryKey
        ReadReg.SetValue("CustID", iCustid)
        ReadReg.SetValue("MainVersion", ProductVersion)
        '应用程序注册表
        ProductRegKey = ReadReg.OpenSubKey(ProductCode, True)
        ' A missing product is created here, but this path writes no SetupDate or UpdateDate
        ' values for it.
        If ProductRegKey Is Nothing Then
            ProductRegKey = ReadReg.CreateSubKey(ProductCode, RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
        ProductRegKey.SetValue("ProductCode", ProductCode)
        ProductRegKey.SetValue("ProductNo", ProductNo)
        ProductRegKey.SetValue("ProductNoOrignal", ProductNoOrignal)
        ProductRegKey.SetValue("ProductVersion", ProductVersion)
        ProductRegKey.SetValue("LicenseData", LicenseData)
        ProductRegKey.SetValue("IsActivated", IIf(LicenseData = "", "0", "1"))
        ProductRegKey.SetValue("ProductVersionMain", ProductVersion)
        ProductRegKey.SetValue("ActivateDate", IIf(LicenseData <> "", DateAndTime.Now.ToShortDateString, ""))
    End Sub

    ''' <summary>
    ''' Records a new ProductVersion and today's UpdateDate in the ClassesRoot copy, then the user
    ''' copy, then the main key. Unlike AddProduct it neither opens nor creates keys, so all three
    ''' fields and the product subkeys must already exist. A Nothing throws partway and leaves the
    ''' later keys unchanged.
    ''' </summary>
    Public Shared Sub UpdateProduct(ByVal ProductCode As String, ByVal ProductVersion As String)
        UpdateProduct(VirRegKeyRoot, ProductCode, ProductVersion)
        UpdateProduct(VirRegKeyUser, ProductCode, ProductVersion)
        UpdateProduct(RegKeyRoot, ProductCode, ProductVersion)
    End Sub

    ''' <summary>
    ''' Only ProductVersion changes; ProductVersionMain keeps the value written when the product was
    ''' added or activated.
    ''' </summary>
    Private Shared Sub UpdateProduct(ByVal ReadReg As RegistryKey, ByVal ProductCode As String, ByVal ProductVersion As String)
        Dim ProductRegKey As RegistryKey
        '应用程序注册表
        ProductRegKey = ReadReg.OpenSubKey(ProductCode, True)
        ProductRegKey.SetValue("ProductVersion", ProductVersion)
        ProductRegKey.SetValue("UpdateDate", DateAndTime.Now.ToShortDateString)
    End Sub

    ''' <summary>
    ''' The stored text "adv" maps to Advance, and anything else, including a missing value, maps to
    ''' Runtime. The setter writes "adv" or "rut".
    ''' </summary>
    Public Shared Property MainVersion() As iModelVersion
        Get
            If RegKeyRoot.GetValue("MainVersion") = "adv" Then
                Return iModelVersion.Advance
            Else
                Return iModelVersion.Runtime
            End If
        End Get
        Set(ByVal value As iModelVersion)
            If value = iModelVersion.Advance Then
                RegKeyRoot.SetValue("MainVersion", "adv")
            Else
                RegKeyRoot.SetValue("MainVersion", "rut")
            End If
        End Set
    End Property

    Public Shared Property Version() As String
        Get
            ' Returns the raw value, which is Nothing when it is absent.
            Return RegKeyRoot.GetValue("Version")
        End Get
        Set(ByVal value As String)
            RegKeyRoot.SetValue("Version", value)
        End Set
    End Property
    Public Shared Property UpdateVersion() As String
        Get
            Return RegKeyRoot.GetValue("UpdateVersion")
        End Get
        Set(ByVal value As String)
            RegKeyRoot.SetValue("UpdateVersion", value)
        End Set
    End Property
    ''' <summary>
    ''' A missing or empty value is written back as "1.0" and returned, so later reads find it
    ''' stored.
    ''' </summary>
    Public Shared Property ManagerVersion() As String
        Get
            If RegKeyRoot.GetValue("ManagerVersion") = "" Or RegKeyRoot.GetValue("ManagerVersion") Is Nothing Then
                RegKeyRoot.SetValue("ManagerVersion", "1.0")
                Return "1.0"
            End If
            Return RegKeyRoot.GetValue("ManagerVersion")
        End Get
        Set(ByVal value As String)
            RegKeyRoot.SetValue("ManagerVersion", value)
        End Set
    End Property
    Public Shared Property WebServiceVersion() As String
        Get
            ' Same self-repair as ManagerVersion, with "1.0" as the default.
            If RegKeyRoot.GetValue("WebServiceVersion") = "" Or RegKeyRoot.GetValue("WebServiceVersion") Is Nothing Then
                RegKeyRoot.SetValue("WebServiceVersion", "1.0")
                Return "1.0"
            End If
            Return RegKeyRoot.GetValue("WebServiceVersion")
        End Get
        Set(ByVal value As String)
            RegKeyRoot.SetValue("WebServiceVersion", value)
        End Set
    End Property

    Public Shared Property ManagerPath() As String
        Get
            ' A missing or empty path is restored from RunPath and saved.
            If RegKeyRoot.GetValue("ManagerPath") = "" Or RegKeyRoot.GetValue("ManagerPath") Is Nothing Then
                RegKeyRoot.SetValue("ManagerPath", RunPath)
                Return RunPath
            End If
            Return RegKeyRoot.GetValue("ManagerPath")
        End Get
        Set(ByVal value As String)
            RegKeyRoot.SetValue("ManagerPath", value)
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so it returns Object.
    ''' </summary>
    Public Shared ReadOnly Property RunPath
        Get
            Return SystemSettings.SavePath
        End Get
    End Property

    ''' <summary>
    ''' Opens the product subkey read-only in the ClassesRoot copy, with an empty code meaning
    ''' ProductID. It returns Nothing for an absent product and throws if that root field is
    ''' Nothing.
    ''' </summary>
    Public Shared ReadOnly Property ProductKey(Optional ByVal ProductCode As String = "") As RegistryKey
        Get
            If ProductCode = "" Then ProductCode = ProductID
            Return VirRegKeyRoot.OpenSubKey(ProductCode)
        End Get
    End Property
    ''' <summary>
    ''' Same lookup against the main key; IsActivated, AdvanceSN and RuntimeSN read through it.
    ''' </summary>
    Public Shared ReadOnly Property ProductRootKey(Optional ByVal ProductCode As String = "") As RegistryKey
        Get
            If ProductCode = "" Then ProductCode = ProductID
            Return RegKeyRoot.OpenSubKey(ProductCode)
        End Get
    End Property
    ''' <summary>
    ''' Same lookup against the current-user copy.
    ''' </summary>
    Public Shared ReadOnly Property ProductUserKey(Optional ByVal ProductCode As String = "") As RegistryKey
        Get
            If ProductCode = "" Then ProductCode = ProductID
            Return VirRegKeyUser.OpenSubKey(ProductCode)
        End Get
    End Property

    ''' <summary>
    ''' The product counts as activated when its LicenseData under the main key equals the encoded
    ''' MacAddress stored in the main key itself. Passing a code replaces the shared ProductID for
    ''' this call and every later call without a code.
    ''' </summary>
    Public Shared ReadOnly Property IsActivated(Optional ByVal ProductCode As String = "") As Boolean
        Get
            Dim MacAddress As String
            Dim LicenseData As String
            If ProductCode <> "" Then ProductID = ProductCode
            If ProductRootKey Is Nothing Then Return False
            MacAddress = RegKeyRoot.GetValue("MacAddress")
            LicenseData = ProductRootKey.GetValue("LicenseData")
            ' If MacAddress is absent, StringEnCode fails and returns an exception message, which
            ' is then compared like any other string.
            Return StringEnCode(MacAddress) = LicenseData
        End Get
    End Property

    ''' <summary>
    ''' Deletes the ProductID subkey from all three locations, but only when the main key still
    ''' holds its ProductCode. DeleteSubKey with False tolerates a subkey that is already gone,
    ''' while a missing root key throws and skips the deletions after it. The root keys and their
    ''' own values remain.
    ''' </summary>
    Public Shared Sub RemoveKey()
        Dim ProductCode
        Try
            ProductCode = Registry.ClassesRoot.OpenSubKey(RootString & "\\" & ProductID, True).GetValue("ProductCode").ToString
        Catch ex As Exception
        End Try
        If Not ProductCode Is Nothing Then
            Registry.ClassesRoot.OpenSubKey(RootString, True).DeleteSubKey(ProductID, False)
            Registry.CurrentUser.OpenSubKey(VirUserString, True).DeleteSubKey(ProductID, False)
            Registry.ClassesRoot.OpenSubKey(VirRootString, True).DeleteSubKey(ProductID, False)
        End If
    End Sub
    Public Shared ReadOnly Property AdvanceSN() As String
        Get
            ' Reads ProductNoOrignal from the main key's product entry and throws if that entry is
            ' missing.
            Return ProductRootKey.GetValue("ProductNoOrignal")
        End Get
    End Property
    Public Shared ReadOnly Property RuntimeSN() As String
        Get
            Return ProductRootKey.GetValue("ProductNo")
        End Get
    End Property
    Public Shared ReadOnly Property CustID() As String
        Get
            ' Reads CustID from the main key, as last written by CreateRegKey or ActivateProduct.
            Return RegKeyRoot.GetValue("CustID")
        End Get
    End Property
    ''' <summary>
    ''' Encrypts the input's ASCII bytes with DES under a fixed key and IV in the provider's default
    ''' CBC mode with PKCS7 padding, then returns Base64. Equal inputs always give equal output,
    ''' which IsActivated relies on. Example: a 17-character input pads to 24 bytes, giving 32
    ''' Base64 characters. On any exception the exception message is returned instead.
    ''' </summary>
    Private Shared Function StringEnCode(ByVal stringToEncrypt As String) As String
        Dim encodeResult As String
        Try
            Dim Key() As Byte
            Key = New Byte(7) {1, 2, 3, 4, 5, 6, 7, 8} 'KEY_PLACEHOLDER
            Dim IV() As Byte
            IV = New Byte(7) {3, 16, 18, 23, 24, 39, 4, 26}
            Dim des As New DESCryptoServiceProvider

            Dim inputByteArray() As Byte
            ' ASCII encoding turns every non-ASCII character into "?", so inputs that differ only
            ' in such characters encode alike.
            inputByteArray = Encoding.ASCII.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream
            des.Key = Key
            des.IV = IV
            Dim byt As ICryptoTransform = des.CreateDecryptor
            Dim cs As CryptoStream
            cs = New CryptoStream(ms, des.CreateEncryptor(Key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block; without it the stream would be missing
            ' its final bytes.
            cs.FlushFinalBlock()

            encodeResult = Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            encodeResult = ex.Message
        End Try

        Return encodeResult
    End Function

    ''' <summary>
    ''' Used as a plain prefix for every XML file name, so the path has to end with a separator.
    ''' </summary>
    Private Function FilePath() As String
        Return SystemSettings.SavePath
    End Function


    ''' <summary>
    ''' Constructing an instance immediately builds the tables and loads the saved XML.
    ''' </summary>
    Public Sub New()
        GetDataSchemaAndData()
    End Sub

    ''' <summary>
    ''' Adds any missing table with its primary key, then merges aplist.xml. APProduct is keyed by
    ''' ProductCode, Projects by WebSite and ProjectID, and Products by WebSite, ProjectID and
    ''' ProductCode.
    ''' </summary>
    Private Sub GetDataSchemaAndData()
        Dim mT As DataTable
        Dim WebSite As DataColumn, ProjectID As DataColumn
        Dim ProductCode As DataColumn
        Dim mDs As DataSet
        If Not ds.Tables.Contains("APProduct") Then
            mT = New DataTable("APProduct")
            ProductCode = New DataColumn("ProductCode", GetType(String))
            mT.Columns.Add(ProductCode)
            mT.Columns.Add(New DataColumn("ProductNo", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductName", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductVersion", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductNameCN", GetType(String)))
            mT.Columns.Add(New DataColumn("LicenseData", GetType(String)))
            mT.Columns.Add(New DataColumn("IsLicensed", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductVersionMain", GetType(String)))
            mT.Columns.Add(New DataColumn("SetupDate", GetType(String)))
            mT.Columns.Add(New DataColumn("ActivateDate", GetType(String)))
            mT.Columns.Add(New DataColumn("UpdateDate", GetType(String)))
            mT.PrimaryKey = {ProductCode}
            ds.Tables.Add(mT)
        End If
        If Not ds.Tables.Contains("Projects") Then
            mT = New DataTable("Projects")
            WebSite = New DataColumn("WebSite", GetType(String))
            mT.Columns.Add(WebSite)
            ProjectID = New DataColumn("ProjectID", GetType(String))
            mT.Columns.Add(ProjectID)
            mT.Columns.Add(New DataColumn("apname", GetType(String)))
            mT.Columns.Add(New DataColumn("appath", GetType(String)))
            mT.Columns.Add(New DataColumn("setupdate", GetType(String)))
            mT.Columns.Add(New DataColumn("updatedate", GetType(String)))
            mT.Columns.Add(New DataColumn("mainversion", GetType(String)))
            mT.Columns.Add(New DataColumn("version", GetType(String)))
            mT.Columns.Add(New DataColumn("isactivate", GetType(String)))
            mT.PrimaryKey = {WebSite, ProjectID}
            ds.Tables.Add(mT)
        End If
        If Not ds.Tables.Contains("Products") Then
            mT = New DataTable("Products")
            WebSite = New DataColumn("WebSite", GetType(String))
            mT.Columns.Add(WebSite)
            ProjectID = New DataColumn("ProjectID", GetType(String))
            mT.Columns.Add(ProjectID)
            ProductCode = New DataColumn("ProductCode", GetType(String))
            mT.Columns.Add(ProductCode)
            mT.Columns.Add(New DataColumn("ProductNo", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductName", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductVersion", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductNameCN", GetType(String)))
            mT.Columns.Add(New DataColumn("LicenseData", GetType(String)))
            mT.Columns.Add(New DataColumn("IsLicensed", GetType(String)))
            mT.Columns.Add(New DataColumn("ProductVersionMain", GetType(String)))
            mT.Columns.Add(New DataColumn("SetupDate", GetType(String)))
            mT.PrimaryKey = {WebSite, ProjectID, ProductCode}
            ds.Tables.Add(mT)
        End If
        Try
            mDs = New DataSet
            mDs.ReadXml(FilePath() & "aplist.xml")
            ' Merge matches rows by primary key, so file rows replace rows with the same key, and
            ' AcceptChanges marks everything unchanged. Any read failure, such as a missing file
            ' on first run, is swallowed and leaves the tables empty.
            ds.Merge(mDs)
            ds.AcceptChanges()
            mDs.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes each table to its own "&lt;TableName&gt;.xml" with schema, then writes the whole
    ''' DataSet to aplist.xml, which is the only file loaded back.
    ''' </summary>
    Public Sub SaveXml()
        For Each mT As DataTable In ds.Tables
            mT.WriteXml(FilePath() & mT.TableName & ".xml", XmlWriteMode.WriteSchema)
        Next
        ds.WriteXml(FilePath() & "aplist.xml", XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Looks up a table by the enum value's name, so that name must match one of the three table
    ''' names; a name that matches none returns Nothing.
    ''' </summary>
    Public Function GetDataTable(ByVal TableName As Tables) As DataTable
        Return ds.Tables(TableName.ToString)
    End Function

End Class
