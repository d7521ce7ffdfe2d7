' Renders iButton on the design surface through the base ButtonDesigner, first copying Key into
' Text when Text is empty so a key-only button still shows a caption; any exception while doing so
' is shown as the designer's error HTML.
Imports System
Imports System.Web.UI.Design.WebControls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Web.UI.Design
Imports Belneren.Web.UI.WebControls
Imports Belneren.Localization


Namespace UI.Design.WebControls


    Public Class iButtonDesigner
        Inherits ButtonDesigner

        Public Overrides Function GetDesignTimeHtml() As String

            Dim WebControl As iButton = Component
            Dim DesignTimeHtml As String = Nothing

            ' If we are using a key set the text to a default so it will be seen.
            Try
                ' A Nothing Key or Text compares equal to "" here, so it counts as empty.
                If WebControl.Key <> "" And WebControl.Text = "" Then
                    WebControl.Text = WebControl.Key
                End If
                DesignTimeHtml = MyBase.GetDesignTimeHtml()
            Catch ex As Exception
                DesignTimeHtml = GetErrorDesignTimeHtml(ex)
            End Try
            Return DesignTimeHtml
        End Function

    End Class

End Namespace
