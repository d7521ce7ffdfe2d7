Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ActivateService
    
    ''' <summary>
    ''' Client proxy for the activation web service: each method packs its arguments into an object
    ''' array, and the base SoapHttpClientProtocol sends them as a document/literal wrapped SOAP
    ''' request and reads back the ModularLicense reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ActivateModularSoap", [Namespace]:="http://service.example/engine/activatemodular")>  _
    Public Class ActivateModular
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs before Url is assigned, so the protocol is set up before
            ' its endpoint is chosen.
            MyBase.New
            ' The app setting is keyed by this type's full name, so a configuration file can move
            ' the endpoint without rebuilding.
            Dim urlSetting As String = System.Configuration.ConfigurationManager.AppSettings("Belneren.Web.Activate.ActivateService.ActivateModular")
            If (Not (urlSetting) Is Nothing) Then
                ' Any configured value is used exactly as given; only a missing key falls back to
                ' the built-in address.
                Me.Url = urlSetting
            Else
                Me.Url = "http://www.activation.example/activate/activatemodular.asmx"
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://service.example/engine/activatemodular/Activate", RequestNamespace:="http://service.example/engine/activatemodular", ResponseNamespace:="http://service.example/engine/activatemodular", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Activate(ByVal ProductCode As String, ByVal ProductSN As String, ByVal MachineId As String) As ModularLicense
            ' Invoke uses the operation name plus arguments in the order ProductCode, ProductSN,
            ' MachineId, which must match the service's message parts; element 0 of the result
            ' holds the return value.
            Dim results() As Object = Me.Invoke("Activate", New Object() {ProductCode, ProductSN, MachineId})
            Return CType(results(0),ModularLicense)
        End Function
        
        '''<remarks/>
        Public Function BeginActivate(ByVal ProductCode As String, ByVal ProductSN As String, ByVal MachineId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same call without blocking; the result is available only by passing the
            ' returned IAsyncResult to EndActivate.
            Return Me.BeginInvoke("Activate", New Object() {ProductCode, ProductSN, MachineId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndActivate(ByVal asyncResult As System.IAsyncResult) As ModularLicense
            ' EndInvoke waits if the call is still running and rethrows any fault raised by the
            ' remote call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ModularLicense)
        End Function
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.example/engine/activatemodular")>  _
    Public Class ModularLicense
        
        '''<remarks/>
        Public Message As String
        
        '''<remarks/>
        Public LicenseData As String
        
        '''<remarks/>
        Public IsLicensed As Boolean
    End Class
End Namespace
