' Stand-in for the web reference "UpdService" of 009_ZendaZa: the SOAP proxy of the vendor's
' UpdateService web service (an outside server, not in this repository and not reachable here).
' Only the members 009 calls (Common.WriteLogtoWan): Url, UseDefaultCredentials, writeLog(xml),
' Dispose. It posts writeLog as a SOAP 1.1 call to Url, as the generated proxy would.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace UpdService

    <WebServiceBinding(Name:="UpdateServiceSoap", [Namespace]:="http://tempuri.org/")>
    Public Class UpdateService
        Inherits SoapHttpClientProtocol

        <SoapDocumentMethod("http://tempuri.org/writeLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub writeLog(ByVal xmlstr As String)
            Me.Invoke("writeLog", New Object() {xmlstr})
        End Sub

    End Class

End Namespace
