Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Numeric text box: an iTextBox whose ItemType is the NumericType (ItemIsNumeric unless set).
''' </summary>
Public Class iTextBoxNumeric
    Inherits iTextBox

    ''' <summary>
    ''' NumericType is another name for ItemType and reads and writes the same ViewState key, so
    ''' setting either one changes both.
    ''' </summary>
    <Category("Belneren"), Description("NumericType")> _
    Public Overridable Property NumericType() As iItemType
        Get
            Return ItemType
        End Get
        Set(ByVal value As iItemType)
            ItemType = value
        End Set
    End Property

    Public Overrides Property ItemType() As iItemType
        Get
            ' Only the default differs from iTextBox. Unset reads as ItemIsNumeric, so iValue is
            ' formatted with Precision 2 and separators unless configured; setting a non-numeric
            ' type such as ItemIsString turns formatting and the Numeric check off.
            If ViewState("_ItemType") Is Nothing Then Return iItemType.ItemIsNumeric
            Return CType(ViewState("_ItemType"), iItemType)
        End Get
        Set(ByVal value As iItemType)
            ViewState("_ItemType") = value
        End Set
    End Property
End Class
End Namespace
