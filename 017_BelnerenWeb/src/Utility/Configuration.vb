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

        Private Shared _Config As Configuration

        ''' <summary>
        ''' The section is read once and kept (Mono hands a legacy section handler's object out only once).
        ''' </summary>
        Public Shared Function GetConfig() As Configuration
            If _Config Is Nothing Then _Config = CType(System.Configuration.ConfigurationManager.GetSection(SectionName), Configuration)
            Return _Config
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
                If _LanguageFilePath.StartsWith("~") Then
                    Return IO.Path.Combine(DataAccess.iXmlProvider.SavePath, _LanguageFilePath.TrimStart("~"c, "/"c))
                End If
                Return _LanguageFilePath
            End Get
        End Property

        Public Sub LoadConfigValues(ByVal node As XmlNode)
            If Not node.Attributes("DefaultCultureName") Is Nothing Then _DefaultCultureName = node.Attributes("DefaultCultureName").Value
            If Not node.Attributes("LanguageFilePath") Is Nothing Then _LanguageFilePath = node.Attributes("LanguageFilePath").Value
        End Sub
    End Class
End Namespace
