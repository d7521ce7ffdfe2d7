Imports System

Namespace Utility
    Friend Class ConfigurationHandler : Implements System.Configuration.IConfigurationSectionHandler

#Region "Member Methods"

        Public Function Create(ByVal parent As Object, ByVal configContext As Object, ByVal node As System.Xml.XmlNode) As Object Implements System.Configuration.IConfigurationSectionHandler.Create
            ' Called by the .NET configuration system for the section this handler is registered
            ' for. The raw XML node goes to LoadConfigValues, and the filled Configuration object
            ' becomes the section value.
            Dim _Configuration As New Configuration
            _Configuration.LoadConfigValues(node)
            Return _Configuration
        End Function

#End Region

    End Class
End Namespace
