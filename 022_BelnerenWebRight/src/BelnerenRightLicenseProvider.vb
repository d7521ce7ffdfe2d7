''' <summary>
''' Supplies the inherited license provider with license text read through a new iLicenseReader on
''' each call, and with the fixed product code BELNEREN.WEB.
''' </summary>
Public Class BelnerenRightLicenseProvider
    Inherits Belneren.Web.BelnerenLicense.iLicenseProvider
    Protected Overrides Function GetLicenseData(ByVal type As System.Type) As String
        Dim rValue As String = ""
        Dim Reader As New Belneren.Web.BelnerenLicense.iLicenseReader
        rValue = Reader.LicenseData()
        Return rValue
    End Function
    Protected Overrides Function GetProductCode() As String
        Dim rValue As String = ""
        rValue = "BELNEREN.WEB"
        Return rValue
    End Function
End Class
