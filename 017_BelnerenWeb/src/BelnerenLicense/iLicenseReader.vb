Imports Microsoft
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports System.Security
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Web
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Namespace BelnerenLicense
    Public Class iLicenseReader
        ''' <summary>
        ''' Product code used by every parameterless overload, both as the registry subkey name and
        ''' as the record key in the XML "approduct" table.
        ''' </summary>
        Private ProductCode As String = "BELNEREN.WEB"
        Private RootString As String = "System.Runtime.Software.Management.Web"
        ''' <summary>
        ''' Set only when RegisterMode finds the product value in the registry. The registry
        ''' branches open product subkeys from it.
        ''' </summary>
        Private ReadReg As RegistryKey = Nothing
        ''' <summary>
        ''' Starts as "RegisterSheet" and is switched to "LocalXml" by RegisterMode. Nothing
        ''' switches it back, so once an instance falls back to XML it stays there.
        ''' </summary>
        Public _RegisterMode As String = "RegisterSheet"
        ''' <summary>
        ''' Must stay byte-identical to iLicenseProvider's key and IV, or isActivate and the
        ''' provider would derive different keys from the same machine ID.
        ''' </summary>
        Private Shared key As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
        Private Shared IV As Byte() = {8, 7, 6, 5, 4, 3, 2, 1}
        ''' <summary> 判斷目前的機碼在註冊庫可獲得到否
        ''' 決定存取註冊庫，或者是XML檔案
        ''' </summary>
        Public Function RegisterMode() As String

            Dim getValue As Object = Nothing
            ' OpenSubKey returns Nothing for a missing key, so the chained call throws; the empty
            ' Catch turns any such failure into getValue = Nothing.
            Try
                getValue = ClassesRoot.OpenSubKey(RootString).OpenSubKey(ProductCode).GetValue("ProductCode").ToString
            Catch ex As Exception
            End Try

            If getValue Is Nothing Then
                _RegisterMode = "LocalXml"
            Else
                ' The root is reopened read-only on every call. If the registry appears after the
                ' instance has already switched to "LocalXml", ReadReg is still set but the
                ' returned mode stays "LocalXml".
                ReadReg = ClassesRoot.OpenSubKey(RootString, False)
            End If
            Return _RegisterMode
        End Function
        Public Sub New()

        End Sub
        ''' <summary>判斷存取此產品的運作程式使用限制 Advance and Runtime </summary>
        ''' <returns>傳回使用限制方式 ==> iModelVersion.Advance and iModelVersion.Runtime</returns>
        Public Function ProductVersionMain() As iModelVersion
            Return ProductVersionMain(ProductCode)
        End Function
        ''' <param name="_ProductCode">註冊產品</param>
        Public Function ProductVersionMain(ByVal _ProductCode As String) As iModelVersion
            ' Any exception in the registry branch, such as a missing product subkey, is
            ' swallowed, and control falls through to the XML lookup below.
            If RegisterMode() = "RegisterSheet" Then
                Try
                    If ReadReg.OpenSubKey(_ProductCode).GetValue("ProductVersionMain") = "adv" Then
                        Return iModelVersion.Advance
                    Else
                        ' When the "unique" setting equals this fixed identifier string,
                        ' OpenRuntime is reported in place of Runtime; the same test is repeated
                        ' for the XML path.
                        If Utility.SystemSettings.GetSetting("unique") = "f9c96f6c-d7bc-42ff-9787-8552441241bb" Then
                            Return iModelVersion.OpenRuntime
                        Else
                            Return iModelVersion.Runtime
                        End If

                    End If
                Catch ex As Exception

                End Try

            End If

            ' Reached in XML mode or after a registry failure. A missing record leaves the version
            ' empty, so the result is Runtime or OpenRuntime, never Advance.
            Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", _ProductCode)


            Dim _ProductVersionMain As String = ""
            If selectproduct IsNot Nothing Then _ProductVersionMain = selectproduct("ProductVersionMain")
            selectproduct = Nothing

            If _ProductVersionMain = "adv" Then
                Return iModelVersion.Advance
            Else

                If Utility.SystemSettings.GetSetting("unique") = "f9c96f6c-d7bc-42ff-9787-8552441241bb" Then
                    Return iModelVersion.OpenRuntime
                Else
                    Return iModelVersion.Runtime
                End If
            End If

        End Function

        Public Function ProductVersion() As String
            Return ProductVersion(ProductCode)
        End Function
        ''' <param name="_ProductCode">註冊產品</param>
        Public Function ProductVersion(ByVal _ProductCode As String) As String
            ' Reads only the XML record, whatever RegisterMode would return.
            Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", _ProductCode)

            Dim _ProductVersion As String = ""
            If selectproduct IsNot Nothing Then _ProductVersion = selectproduct("ProductVersion")
            selectproduct = Nothing

            Return _ProductVersion

        End Function


        ''' <returns>文字型態使用者代碼</returns>
        Public Function CustID() As String
            Dim getCustID As String = ""
            If RegisterMode() = "RegisterSheet" Then
                ' Reads from the root key itself, not from the product subkey, and has no Try, so
                ' a registry error propagates to the caller.
                getCustID = ReadReg.GetValue("CustID")
            Else
                Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", ProductCode)
                If selectproduct IsNot Nothing Then getCustID = selectproduct("Custid")
                selectproduct = Nothing
            End If
            Return getCustID
        End Function

        ''' <returns>文字型態的產品密封碼</returns>
        Public Function ProductNo() As String
            Return ProductNo(ProductCode)
        End Function
        ''' <param name="_ProductCode">註冊產品</param>
        Public Function ProductNo(ByVal _ProductCode As String) As String
            Dim getProductNo As String = ""
            If RegisterMode() = "RegisterSheet" Then
                Try
                    ' Errors are logged through iMessage.ErrMsgLog and an empty string is
                    ' returned; ProductNoRuntime and LicenseData follow the same pattern with
                    ' different value names.
                    getProductNo = ReadReg.OpenSubKey(_ProductCode).GetValue("ProductNo")

                Catch ex As Exception
                    iMessage.ErrMsgLog(ex.ToString)
                End Try
            Else
                Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", _ProductCode)
                If selectproduct IsNot Nothing Then getProductNo = selectproduct("ProductNo")
                selectproduct = Nothing
            End If
            Return getProductNo

        End Function


        Public Function ProductNoRuntime() As String
            Return ProductNoRuntime(ProductCode)
        End Function
        Public Function ProductNoRuntime(ByVal _ProductCode As String) As String
            Dim getProductNoRuntime As String = ""
            If RegisterMode() = "RegisterSheet" Then
                Try
                    getProductNoRuntime = ReadReg.OpenSubKey(_ProductCode).GetValue("ProductNoRuntime")

                Catch ex As Exception
                    iMessage.ErrMsgLog(ex.ToString)
                End Try
            Else
                Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", _ProductCode)
                If selectproduct IsNot Nothing Then getProductNoRuntime = selectproduct("ProductNoRuntime")
                selectproduct = Nothing
            End If
            Return getProductNoRuntime

        End Function


        Public Function LicenseData() As String
            Return LicenseData(ProductCode)
        End Function
        Public Function LicenseData(ByVal _ProductCode As String) As String
            Dim getLicenseData As String = ""
            If RegisterMode() = "RegisterSheet" Then
                Try
                    ' This value is the stored license key that isActivate compares with the
                    ' encrypted machine ID.
                    getLicenseData = ReadReg.OpenSubKey(_ProductCode).GetValue("LicenseData")

                Catch ex As Exception
                    iMessage.ErrMsgLog(ex.ToString)
                End Try
            Else
                Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", _ProductCode)
                If selectproduct IsNot Nothing Then getLicenseData = selectproduct("LicenseData")
                selectproduct = Nothing
            End If
            Return getLicenseData

        End Function

        ''' <returns>文字型態</returns>
        Public Function ProductNameCN() As String
            ' XML only, like ProductVersion.
            Dim selectproduct As DataRow = iXmlProvider.SelectSingleRecord("approduct", ProductCode)
            Dim _ProductNameCN As String = ""
            If selectproduct IsNot Nothing Then _ProductNameCN = selectproduct("ProductNameCN")
            selectproduct = Nothing
            Return _ProductNameCN
        End Function

        Public ReadOnly Property isActivate() As Boolean
            Get
                Return isActivate(ProductCode)
            End Get
        End Property
        ''' <summary>
        ''' ProductVersionMain is called without _ProductCode, so the OpenRuntime shortcut is
        ''' decided by the default product code even when another code is passed. Each call also
        ''' reruns RegisterMode and the registry reads.
        ''' </summary>
        Public ReadOnly Property isActivate(ByVal _ProductCode As String) As Boolean
            Get
                If ProductVersionMain() = iModelVersion.OpenRuntime Then
                    Return True
                Else

                    Dim machineID As String
                    machineID = GetMachineID()



                    If (machineID Is Nothing) Then
                        ' Unlike the provider, a missing machine ID here throws a plain Exception.
                        Throw New Exception("無法獲取本機唯一標識")
                    End If
                    machineID = Encrypt(machineID)

                    If ProductVersionMain() = iModelVersion.OpenRuntime Then
                        Return True
                    Else
                        ' Case-insensitive comparison with the stored data. If LicenseData returns
                        ' "" because no record or value exists, the non-empty Base64 key cannot
                        ' match, so the result is False.
                        Return String.Compare(machineID, LicenseData(_ProductCode), True, System.Globalization.CultureInfo.InvariantCulture) = 0
                    End If


                End If
            End Get
        End Property
        ''' <summary>
        ''' Must produce exactly the same output as iLicenseProvider.Encrypt, since both sides
        ''' compare against the same stored license data.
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
            cs.FlushFinalBlock()

            OutputText = System.Convert.ToBase64String(ms.ToArray())

            Return OutputText
        End Function

        Protected Function GetMachineID() As String
            '取得本機的機器碼
            Dim lpmi As String = Utility.SystemSettings.GetMACAddress()
            Return lpmi
        End Function
    End Class
End Namespace
