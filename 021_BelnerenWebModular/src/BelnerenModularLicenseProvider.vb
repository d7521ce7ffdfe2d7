' Supplies the license base class with the two values it overrides here: the license text read
' from the server and a fixed product code.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls

Public Class BelnerenModularLicenseProvider
    Inherits BelnerenLicense.iLicenseProvider

    ' get server current license data
    Protected Overrides Function GetLicenseData(ByVal type As System.Type) As String
        ' The type argument is ignored, and a new reader is created on every call, so each request
        ' re-reads the current license data.
        Dim x As BelnerenLicense.iLicenseReader = New BelnerenLicense.iLicenseReader
        Return x.LicenseData()
    End Function

    ' get license product code
    Protected Overrides Function GetProductCode() As String
        Return "BELNEREN.WEB"
    End Function
End Class
