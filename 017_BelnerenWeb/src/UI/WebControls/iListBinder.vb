Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Namespace UI.WebControls
    ''' <summary>
    ''' Binding of the list controls (iDropDownList, iListBox, iRadioButtonList): a SQL string runs
    ''' on DbSelector.GetDbClass(); without DataTextField/DataValueField the first column is the text
    ''' and the second (or the first) the value; texts are translated like iCheckBoxList's and shown
    ''' in the format of the item type; the blank item has "" as text and value.
    ''' </summary>
    Friend Class iListBinder

        Public Shared Function GetDataView(ByVal SelectSql As String) As DataView
            Dim accessor As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Return accessor.GetDataView(SelectSql)
            Finally
                accessor.Dispose()
            End Try
        End Function

        Public Shared Sub Bind(ByVal List As ListControl, ByVal dv As DataView, ByVal AddBlank As Boolean, ByVal ItemType As iItemType)
            If List.DataTextField = "" AndAlso dv.Table.Columns.Count > 0 Then List.DataTextField = dv.Table.Columns(0).ColumnName
            If List.DataValueField = "" AndAlso dv.Table.Columns.Count > 0 Then List.DataValueField = dv.Table.Columns(Math.Min(1, dv.Table.Columns.Count - 1)).ColumnName
            List.Items.Clear()
            If AddBlank Then List.Items.Add(New ListItem("", ""))
            For i As Integer = 0 To dv.Count - 1
                Dim text As String = ItemText(dv(i)(List.DataTextField), ItemType)
                Dim value As String = ItemText(dv(i)(List.DataValueField), iItemType.ItemIsString)
                List.Items.Add(New ListItem(iMessage.LangTranslation(text), iMessage.LangTranslation(value)))
            Next
        End Sub

        ''' <summary>
        ''' A date as yyyy/MM/dd, a month as yyyy/MM, money with two decimals, an integer without
        ''' any; a string, or a value that is not of the type, as it stands.
        ''' </summary>
        Public Shared Function ItemText(ByVal Value As Object, ByVal ItemType As iItemType) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
            Select Case ItemType
                Case iItemType.ItemIsDate
                    If TypeOf Value Is Date Then Return CDate(Value).ToString("yyyy/MM/dd")
                Case iItemType.ItemIsMonth
                    If TypeOf Value Is Date Then Return CDate(Value).ToString("yyyy/MM")
                Case iItemType.ItemIsMoney, iItemType.ItemIsIntegerMoney, iItemType.ItemIsInt
                    Return FormatNumber(CStr(Value), ItemType, 2, False)
            End Select
            Return CStr(Value)
        End Function

        ''' <summary>
        ''' The display of a number: ItemIsInt without decimals, ItemIsIntegerMoney in cents shown
        ''' as Value/100, the other numeric types with Precision decimals; HasSeparator groups the
        ''' thousands. A text that is not a number is returned as it stands.
        ''' </summary>
        Public Shared Function FormatNumber(ByVal Value As String, ByVal ItemType As iItemType, ByVal Precision As Integer, ByVal HasSeparator As Boolean) As String
            Dim d As Decimal
            If Value Is Nothing OrElse Not Decimal.TryParse(Value.Replace(",", ""), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return Value
            Dim digits As Integer = Precision
            Select Case ItemType
                Case iItemType.ItemIsInt
                    digits = 0
                Case iItemType.ItemIsIntegerMoney
                    d = d / 100
                Case iItemType.ItemIsNumeric, iItemType.ItemIsMoney
                Case Else
                    Return Value
            End Select
            Return d.ToString(IIf(HasSeparator, "#,##0", "0") & IIf(digits > 0, "." & New String("0"c, digits), ""), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The value of a number shown by FormatNumber: without separators, ItemIsIntegerMoney back
        ''' in cents. A text that is not a number is returned as it stands.
        ''' </summary>
        Public Shared Function NumberValue(ByVal Text As String, ByVal ItemType As iItemType) As String
            Dim d As Decimal
            If Text Is Nothing OrElse Not Decimal.TryParse(Text.Replace(",", ""), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return Text
            If ItemType = iItemType.ItemIsIntegerMoney Then Return Decimal.Round(d * 100).ToString(Globalization.CultureInfo.InvariantCulture)
            Return Text.Replace(",", "").Trim()
        End Function

        ''' <summary>
        ''' The selected values joined by commas (multiple selection), as iCheckBoxList.SelectedValue.
        ''' </summary>
        Public Shared Function JoinSelected(ByVal List As ListControl, ByVal OfText As Boolean) As String
            Dim s As String = ""
            For Each item As ListItem In List.Items
                If item.Selected Then s &= IIf(s = "", "", ",") & IIf(OfText, item.Text, item.Value)
            Next
            Return s
        End Function

        ''' <summary>
        ''' Selects the items whose value (or text) is one of the comma-separated list; with
        ''' Single only the first match. A value that matches no item selects nothing.
        ''' </summary>
        Public Shared Sub SelectItems(ByVal List As ListControl, ByVal Values As String, ByVal OfText As Boolean, ByVal [Single] As Boolean)
            If Values Is Nothing Then Values = ""
            Dim parts() As String = IIf([Single], New String() {Values}, Split(Values, ","))
            Dim found As Boolean = False
            For Each item As ListItem In List.Items
                Dim key As String = IIf(OfText, item.Text, item.Value)
                Dim hit As Boolean = False
                For Each v As String In parts
                    If Trim(key) = Trim(v) Then hit = True
                Next
                If hit And [Single] And found Then hit = False
                If hit Then found = True
                item.Selected = hit
            Next
            If [Single] And Not found Then
                For Each item As ListItem In List.Items
                    item.Selected = False
                Next
            End If
        End Sub
    End Class
End Namespace
