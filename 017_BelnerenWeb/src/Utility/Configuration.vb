Imports System.Xml

Namespace Utility
    ''' <summary>
    ''' The BelnerenWeb section of web.config, read through ConfigurationHandler:
    ''' &lt;BelnerenWeb DefaultCultureName="zh-tw" LanguageFilePath="~/Language" /&gt;.
    ''' </summary>
    Public Class Configuration

        Public Const SectionName As String = "BelnerenWeb"

        Private _DefaultCultureName As String = ""
        Private _LanguageFilePath As String = ""

        Public Shared Function GetConfig() As Configuration
            Return CType(System.Configuration.ConfigurationManager.GetSection(SectionName), Configuration)
        End Function

        ''' <summary>
        ''' The culture used when the request has none of its own.
        ''' </summary>
        Public ReadOnly Property DefaultCultureName() As String
            Get
                Return _DefaultCultureName
            End Get
        End Property

        ''' <summary>
        ''' The folder that holds one sub-folder per culture with its Resource.xml; "~" is the site root.
        ''' </summary>
        Public ReadOnly Property LanguageFilePath() As String
            Get
                Return _LanguageFilePath
            End Get
        End Property

        Public Sub LoadConfigValues(ByVal node As XmlNode)
            If Not node.Attributes("DefaultCultureName") Is Nothing Then _DefaultCultureName = node.Attributes("DefaultCultureName").Value
            If Not node.Attributes("LanguageFilePath") Is Nothing Then _LanguageFilePath = node.Attributes("LanguageFilePath").Value
            If _LanguageFilePath.StartsWith("~") Then
                _LanguageFilePath = IO.Path.Combine(DataAccess.iXmlProvider.SavePath, _LanguageFilePath.TrimStart("~"c, "/"c))
            End If
        End Sub
    End Class
End Namespace
