' Renders iCheckBox at design time through the base CheckBoxDesigner, and whenever Key is
' non-empty it replaces Text with Key, even over existing text. Only that Key path turns an
' exception into the designer's error HTML; without a Key, an exception from the base rendering
' reaches the caller.
Imports System.Web.UI.Design.WebControls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Web.UI.Design
Imports System.Security.Permissions
Imports Belneren.Web.UI.WebControls
Imports Belneren.Localization

Namespace UI.Design.WebControls

    Public Class iCheckBoxDesigner
        Inherits CheckBoxDesigner

        Public Overrides Function GetDesignTimeHtml() As String
            Dim WebControl As iCheckBox = Component
            Dim DesignTimeHtml As String = Nothing
            ' If we are using a key set the text to a default so it will be seen.
            If WebControl.Key <> "" Then
                Try
                    WebControl.Text = WebControl.Key
                    DesignTimeHtml = MyBase.GetDesignTimeHtml()
                Catch ex As Exception
                    DesignTimeHtml = GetErrorDesignTimeHtml(ex)
                End Try
            Else
                DesignTimeHtml = MyBase.GetDesignTimeHtml()
            End If
            Return DesignTimeHtml
        End Function

    End Class

End Namespace
