Imports System
Imports System.IO
Imports System.Text
Imports System.Collections
Imports System.ComponentModel
Imports System.Security.Cryptography

Namespace BelnerenLicense
    ''' <summary>
    ''' iLicenseProvider 類別供使用元件與其他物件擁有程式限定加入授權特性
    ''' </summary>
    Public Class iLicenseProvider : Inherits LicenseProvider

#Region "Member Definitions"
        ''' <summary>
        ''' A single shared cache for every provider instance, so a license validated once for a
        ''' type is reused by later GetLicense calls in the same process.
        ''' </summary>
        Private Shared ReadOnly LicenseCollector As New iLicenseCollector
        ''' <summary>
        ''' Encrypt uses this key and IV, so stored license data validates only if it was produced
        ''' with the same bytes; iLicenseReader holds identical values.
        ''' </summary>
        Private Shared key As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
        Private Shared IV As Byte() = {8, 7, 6, 5, 4, 3, 2, 1}
#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Overridable factory, so a derived provider can return its own iLicense subtype for
        ''' validated data.
        ''' </summary>
        Protected Overridable Function CreateLicense(ByVal type As Type, ByVal key As String) As iLicense
            Return New iLicense(type, key)
        End Function

        ''' <summary>
        ''' Used only for design-time requests, where no machine check is made.
        ''' </summary>
        Protected Overridable Function CreateEmptyLicense(ByVal type As Type) As iLicense
            Return New iLicense(type, String.Empty)
        End Function

#End Region

#Region "Overridable Methods"
        ''' <summary>
        ''' 取得授權並驗證
        ''' </summary>
        ''' <param name="context">
        ''' 有關此執行的時期相關資訊LicenseContext值<see cref="LicenseContext"/>
        ''' 如果傳入的context為<see cref="LicenseUsageMode.Designtime"/>, 
        ''' 則會回傳一個空的授權
        ''' </param>
        ''' <param name="type">授權項目Type</param>
        ''' <param name="instance">授權物件本身</param>
        ''' <param name="allowExceptions">指定表是否會發出 <see cref="LicenseException"></see>  </param>
        ''' <returns>
        ''' 授權無效時如果allowExceptions=true, 則會發出<see cref="LicenseException"></see>
        ''' </returns>
        ''' <remarks></remarks>
        Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As System.Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
            Dim license As iLicense = Nothing
            Dim errorMessage As String = Nothing
            ' At design time the cache and the machine ID are not consulted; the caller always
            ' gets an empty-key license.
            If context.UsageMode = LicenseUsageMode.Designtime Then
                'This code is only intended to limit access at runtime.
                license = CreateEmptyLicense(type)
            Else
                '查詢取得物件Type的license
                license = LicenseCollector.GetLicense(type)
                ' On a cache miss the license is created and cached only when the data is
                ' non-empty and matches this machine; otherwise license stays Nothing and
                ' errorMessage stays Nothing.
                If license Is Nothing Then
                    Dim licenseData As String = GetLicenseData(type)
                    ' An empty or Nothing data string skips ValidateLicenseData, so GetMachineID
                    ' is never called and no ArgumentNullException can come from it.
                    If (Not (licenseData) Is Nothing AndAlso licenseData.Length <> 0 AndAlso ValidateLicenseData(type, licenseData)) Then
                        license = CreateLicense(type, licenseData)
                        '加入蒐集
                        LicenseCollector.AddLicense(type, license)
                    End If
                ElseIf (Not (ValidateLicense(license, errorMessage))) Then
                    ' A cached license is rechecked against the current machine ID on every call;
                    ' on a mismatch only this call returns Nothing, and the entry stays in the
                    ' collector.
                    license = Nothing
                End If
            End If
            ' Without allowExceptions a failed check is reported only by returning Nothing.
            If (allowExceptions And license Is Nothing) Then

                ' errorMessage is set only when ValidateLicense finds no machine ID for a cached
                ' license; every other failure throws the type-only form.
                If (errorMessage Is Nothing) Then
                    Throw New LicenseException(type)
                End If
                Throw New LicenseException(type, instance, errorMessage)
            End If

            Return license
        End Function

        ''' <summary>
        ''' Returns Nothing here, so GetLicense caches nothing at run time; overriding this method
        ''' is how a derived provider supplies stored license data.
        ''' </summary>
        Protected Overridable Function GetLicenseData(ByVal type As System.Type) As String
            '取得license data
            Dim licFile As String = Nothing
            Return licFile
        End Function

        Protected Overridable Function GetProductCode() As String
            Dim licFile As String = Nothing
            Return licFile
        End Function

        ''' <summary>
        ''' Turns a machine ID into the expected license key: ASCII bytes, DES with the shared key
        ''' and IV, then Base64. The same input always gives the same output, which is what lets the
        ''' key be compared as a string. For example, a 17-character input pads to 24 bytes (three
        ''' 8-byte DES blocks) and yields 32 Base64 characters.
        ''' </summary>
        Private Function Encrypt(ByVal stringToEncrypt As String) As String
            Dim des As New DESCryptoServiceProvider()
            Dim DesEncrypter As ICryptoTransform

            Dim inputByteArray() As Byte
            Dim ms As MemoryStream
            Dim cs As CryptoStream
            Dim OutputText As String

            inputByteArray = Encoding.ASCII.GetBytes(stringToEncrypt)
            ms = New MemoryStream
            des.Key = key
            des.IV = IV

            DesEncrypter = des.CreateDecryptor()
            cs = New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Writes the padded final block; without it the last block would be missing from ms
            ' and the Base64 text would differ.
            cs.FlushFinalBlock()

            OutputText = System.Convert.ToBase64String(ms.ToArray())

            Return OutputText
        End Function

        ''' <summary>
        ''' Recomputes the key from this machine's ID and compares it with the stored key, ignoring
        ''' case. A missing ID is reported through errorMessage and a False result, not an
        ''' exception.
        ''' </summary>
        Protected Overridable Function ValidateLicense(ByVal license As iLicense, ByRef errorMessage As String) As Boolean
            '驗證本機內license一致符合
            Dim machineID As String
            machineID = GetMachineID()
            If (machineID Is Nothing) Then
                errorMessage = "無法獲取本機唯一標識"
                Return False
            End If
            machineID = Encrypt(machineID)
            Return String.Compare(machineID, license.LicenseKey, True, System.Globalization.CultureInfo.InvariantCulture) = 0
        End Function

        ''' <summary>
        ''' Same comparison as ValidateLicense, but a missing machine ID throws
        ''' ArgumentNullException, with the type's full name as the parameter name. That exception
        ''' leaves GetLicense whatever allowExceptions says.
        ''' </summary>
        Protected Overridable Function ValidateLicenseData(ByVal type As Type, ByVal licenseData As String) As Boolean
            Dim machineID As String

            machineID = GetMachineID()
            If (machineID Is Nothing) Then
                Throw New ArgumentNullException(type.FullName, "無法獲取本機唯一標識")
            End If
            machineID = Encrypt(machineID)
            Return String.Compare(machineID, licenseData, True, System.Globalization.CultureInfo.InvariantCulture) = 0
        End Function

        ''' <summary>
        ''' The machine ID is whatever Utility.SystemSettings.GetMACAddress returns; Nothing is
        ''' treated as unavailable by both validators.
        ''' </summary>
        Protected Overridable Function GetMachineID() As String
            '取得本機的機器碼
            Dim lpmi As String = Utility.SystemSettings.GetMACAddress()
            Return lpmi
        End Function

        Private NotInheritable Class iLicenseCollector
            ''' <summary>
            ''' Keyed by Type; HybridDictionary moves from a list to a hash table as the number of
            ''' licensed types grows.
            ''' </summary>
            Private _collectedLicenses As IDictionary = New System.Collections.Specialized.HybridDictionary()

#Region "Public Methods"
            Public Sub AddLicense(ByVal objectType As System.Type, ByVal license As iLicense)
                If (objectType Is Nothing) Then
                    Throw New ArgumentNullException(objectType.FullName)
                End If
                If (license Is Nothing) Then
                    Throw New ArgumentNullException(objectType.FullName)
                End If

                Try
                    _collectedLicenses.Add(objectType, license)
                Catch ex As ArgumentException
                    'Ignore exception: it only means the object type had more than one instance in use.
                    'Since license equality is not overridden, we can afford to ignore this and keep the first license
                End Try
            End Sub

            Public Function GetLicense(ByVal objectType As System.Type) As iLicense
                If (objectType Is Nothing) Then
                    Throw New ArgumentNullException(objectType.FullName)
                End If
                ' The indexer below also yields Nothing for an absent key, so this early return
                ' only saves the lookup.
                If (_collectedLicenses.Count = 0) Then
                    Return Nothing
                End If

                ' A type with no entry gives Nothing, and CType of Nothing stays Nothing, which
                ' GetLicense reads as a cache miss.
                Return CType(_collectedLicenses(objectType), iLicense)
            End Function


            Public Sub RemoveLicense(ByVal objectType As System.Type)
                If (objectType Is Nothing) Then
                    Throw New ArgumentNullException(objectType.FullName)
                End If

                ' Removing a type that was never added changes nothing.
                _collectedLicenses.Remove(objectType)
            End Sub

#End Region
        End Class

#End Region
    End Class
End Namespace
