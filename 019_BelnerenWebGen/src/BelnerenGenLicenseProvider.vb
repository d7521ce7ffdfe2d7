''' <summary>
''' Supplies the inherited license check with license text, read by a new iLicenseReader on each
''' call whatever type is asked for, and the fixed product code "BELNEREN.WEB".
''' </summary>
Public Class BelnerenGenLicenseProvider
    Inherits BelnerenLicense.iLicenseProvider

    Protected Overrides Function GetLicenseData(ByVal type As System.Type) As String
        Dim licenseData As String
        Dim ioreader As New BelnerenLicense.iLicenseReader()
        licenseData = ioreader.LicenseData()

        Return licenseData
    End Function
    Protected Overrides Function GetProductCode() As String
        Return "BELNEREN.WEB"
    End Function

End Class
