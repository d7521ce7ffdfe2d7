Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Date text box: iValue is yyyy/MM/dd, or yyyy/MM when iItemType (markup: DateType) is ItemIsMonth;
''' a date given in another form is written in that form. The client check is
''' BelnerenScript.WebControls.DateCheck.
''' </summary>
Public Class iTextBoxDate
    Inherits iTextBox

    ''' <summary>
    ''' The value is stored under _DateType and defaults to ItemIsDate. The ItemType override maps
    ''' onto it, so the inherited QueueChecks sees ItemIsDate or ItemIsMonth and queues DateCheck.
    ''' </summary>
    <Category("Belneren"), Description("iItemType")> _
    Public Overridable Property iItemType() As iDateType
        Get
            If ViewState("_DateType") Is Nothing Then Return iDateType.ItemIsDate
            Return CType(ViewState("_DateType"), iDateType)
        End Get
        Set(ByVal value As iDateType)
            ViewState("_DateType") = value
        End Set
    End Property

    ''' <summary>
    ''' The name markup gives iItemType.
    ''' </summary>
    <Category("Belneren"), Description("DateType")> _
    Public Property DateType() As iDateType
        Get
            Return iItemType
        End Get
        Set(ByVal value As iDateType)
            iItemType = value
        End Set
    End Property

    Public Overrides Property ItemType() As Belneren.Web.iItemType
        Get
            ' Every value other than ItemIsMonth reads back as ItemIsDate, so IsNumericType is
            ' False here and no number formatting applies.
            If iItemType = iDateType.ItemIsMonth Then Return Belneren.Web.iItemType.ItemIsMonth
            Return Belneren.Web.iItemType.ItemIsDate
        End Get
        Set(ByVal value As Belneren.Web.iItemType)
            ' Any ItemType other than ItemIsMonth is stored as ItemIsDate; for example, setting
            ' ItemIsNumeric yields a date box.
            iItemType = IIf(value = Belneren.Web.iItemType.ItemIsMonth, iDateType.ItemIsMonth, iDateType.ItemIsDate)
        End Set
    End Property

    Public Overrides Property iValue() As String
        Get
            ' The getter returns Text as typed, with no reformatting.
            Return Text
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            Dim d As Date
            ' Parsing uses the invariant culture. Empty text and text that does not parse are
            ' written to Text unchanged.
            If value <> "" AndAlso Date.TryParse(value, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, d) Then
                ' Month mode drops the day. The invariant culture makes "/" a literal slash
                ' whatever the server culture is.
                value = d.ToString(IIf(iItemType = iDateType.ItemIsMonth, "yyyy/MM", "yyyy/MM/dd"), System.Globalization.CultureInfo.InvariantCulture)
            End If
            Text = value
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        ' An unset MaxLength (0) becomes the length of the format: 7 for yyyy/MM and 10 for
        ' yyyy/MM/dd. An explicit MaxLength is left to the base class.
        If MaxLength = 0 Then writer.AddAttribute(HtmlTextWriterAttribute.Maxlength, IIf(iItemType = iDateType.ItemIsMonth, "7", "10"))
        MyBase.AddAttributesToRender(writer)
    End Sub
End Class
End Namespace
