Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Month text box: an iTextBoxDate for yyyy/MM.
''' </summary>
Public Class iTextBoxMonth
    Inherits iTextBoxDate

    ''' <summary>
    ''' This uses the same _DateType key as iTextBoxDate; only the default changes to ItemIsMonth.
    ''' ItemType, the yyyy/MM format and maxlength 7 therefore follow unless DateType is set.
    ''' </summary>
    Public Overrides Property iItemType() As iDateType
        Get
            If ViewState("_DateType") Is Nothing Then Return iDateType.ItemIsMonth
            Return CType(ViewState("_DateType"), iDateType)
        End Get
        Set(ByVal value As iDateType)
            ViewState("_DateType") = value
        End Set
    End Property
End Class
End Namespace
