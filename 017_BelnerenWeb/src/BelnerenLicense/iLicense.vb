Imports System
Imports System.ComponentModel

Namespace BelnerenLicense
    ''' <summary>存儲物件授權型態與授權密匙，由 <see cref="iLicenseProvider"/> 使用</summary>
    Public Class iLicense : Inherits License
#Region "License Model"
        ''' <summary>
        ''' Type the license was issued for; it is set once by the constructor and read back through
        ''' LicensedType.
        ''' </summary>
        Private _type As Type
        Private _key As String

        ''' <summary>
        ''' The key is kept exactly as passed: iLicenseProvider supplies either license data that
        ''' passed validation or an empty string for design-time use.
        ''' </summary>
        Public Sub New(ByVal type As Type, ByVal key As String)
            _type = type
            _key = key
        End Sub
        ''<summary>'取得唯一授權密匙</summary>
        Public Overrides ReadOnly Property LicenseKey() As String
            Get
                Return _key
            End Get
        End Property
        ''<value>實體物件的型態</value>
        Public ReadOnly Property LicensedType() As System.Type
            Get
                Return _type
            End Get
        End Property
        ''' <summary>
        ''' The license holds nothing that needs releasing, so Dispose is empty.
        ''' </summary>
        Public Overrides Sub Dispose()
        End Sub

#End Region
    End Class
End Namespace
