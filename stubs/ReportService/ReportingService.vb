' Stand-in for the web reference "ReportService" of 019_BelnerenWebGen: the SOAP proxy of a SQL Server
' Reporting Services report server's ReportService.asmx (an outside server, not in this repository).
' Only the members iRpsPublish.aspx.vb calls: Url, Credentials, FindItems, CreateFolder,
' CreateDataSource, CreateReport and the types they take. Each call is an HTTP POST to Url
' (?op=<method>&<arguments>, the report definition as the body) answered by the report server
' stand-in stubs/ReportServer (ReportServiceHandler), which keeps the folders, data sources and
' reports it is given. The address is read from the appSettings key
' "Belneren.Web.Gen.ReportService.ReportingService".
Imports System.Collections.Specialized
Imports System.Net
Imports System.Text
Imports System.Web

Namespace ReportService

    Public Class ReportingService

        Public Url As String
        Public Credentials As ICredentials

        Public Sub New()
            Url = System.Configuration.ConfigurationManager.AppSettings("Belneren.Web.Gen.ReportService.ReportingService")
        End Sub

        ''' <summary>
        ''' The catalog items below Folder (at any depth) that meet the conditions (all of them for And).
        ''' </summary>
        Public Function FindItems(ByVal Folder As String, ByVal BooleanOperator As BooleanOperatorEnum, ByVal Conditions() As SearchCondition) As CatalogItem()
            Dim args As New NameValueCollection
            args("Folder") = Folder
            args("BooleanOperator") = BooleanOperator.ToString
            For Each c As SearchCondition In Conditions
                args.Add("Condition", c.Name & "=" & c.Value)
            Next
            Dim items As New List(Of CatalogItem)
            For Each line As String In Send("FindItems", args, Nothing).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim f() As String = line.Split(ControlChars.Tab)
                items.Add(New CatalogItem With {.Type = f(0), .Path = f(1), .Name = f(2)})
            Next
            Return items.ToArray
        End Function

        Public Sub CreateFolder(ByVal Folder As String, ByVal Parent As String, ByVal Properties() As [Property])
            Dim args As New NameValueCollection
            args("Folder") = Folder
            args("Parent") = Parent
            Send("CreateFolder", args, Nothing)
        End Sub

        Public Sub CreateDataSource(ByVal DataSource As String, ByVal Parent As String, ByVal Overwrite As Boolean, ByVal Definition As DataSourceDefinition, ByVal Properties() As [Property])
            Dim args As New NameValueCollection
            args("DataSource") = DataSource
            args("Parent") = Parent
            args("Overwrite") = Overwrite.ToString
            args("Extension") = Definition.Extension
            args("ConnectString") = Definition.ConnectString
            args("CredentialRetrieval") = Definition.CredentialRetrieval.ToString
            args("Enabled") = Definition.Enabled.ToString
            Send("CreateDataSource", args, Nothing)
        End Sub

        Public Sub CreateReport(ByVal Report As String, ByVal Parent As String, ByVal Overwrite As Boolean, ByVal Definition() As Byte, ByVal Properties() As [Property])
            Dim args As New NameValueCollection
            args("Report") = Report
            args("Parent") = Parent
            args("Overwrite") = Overwrite.ToString
            Send("CreateReport", args, Definition)
        End Sub

        Private Function Send(ByVal op As String, ByVal args As NameValueCollection, ByVal body() As Byte) As String
            Dim address As New StringBuilder(Url & "?op=" & op)
            For Each key As String In args.AllKeys
                For Each value As String In args.GetValues(key)
                    address.Append("&" & key & "=" & HttpUtility.UrlEncode(value))
                Next
            Next
            Using client As New WebClient
                client.Credentials = Credentials
                client.Encoding = Encoding.UTF8
                Return Encoding.UTF8.GetString(client.UploadData(address.ToString, "POST", If(body, New Byte() {})))
            End Using
        End Function

    End Class

    Public Class CatalogItem
        Public Type As String
        Public Path As String
        Public Name As String
    End Class

    Public Class SearchCondition
        Public Condition As ConditionEnum
        Public ConditionSpecified As Boolean
        Public Name As String
        Public Value As String
    End Class

    Public Enum ConditionEnum
        [Equals]
    End Enum

    Public Enum BooleanOperatorEnum
        [And]
    End Enum

    Public Class [Property]
        Public Name As String
        Public Value As String
    End Class

    Public Class DataSourceDefinition
        Public CredentialRetrieval As CredentialRetrievalEnum
        Public ConnectString As String
        Public Enabled As Boolean
        Public EnabledSpecified As Boolean
        Public Extension As String
        Public ImpersonateUser As Boolean
        Public ImpersonateUserSpecified As Boolean
        Public Prompt As String
        Public WindowsCredentials As Boolean
    End Class

    Public Enum CredentialRetrievalEnum
        Integrated
    End Enum

End Namespace
