' Builds the cells of a GridView template column: the header gets the column name in bold, and
' each data row gets an HTML checkbox. The checkbox is disabled at data-binding time whenever the
' row's value for that column is non-empty. The constructor stores the row type, column name and
' control ID, which InstantiateIn and the binding handler both read.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class GridViewCheckBoxTemplate
    Implements ITemplate


    Dim templateType As DataControlRowType
    Dim columnName As String
    Dim cId As String
    'constructor
    Public Sub New(ByVal type As DataControlRowType, ByVal colname As String, ByVal controlId As String)
        templateType = type
        columnName = colname
        cId = controlId
    End Sub

    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn

        ' Row types other than Header and DataRow, such as Footer, get no control.
        Select Case templateType

            Case DataControlRowType.Header

                Dim lc As New Literal

                lc.ID = cId
                lc.Text = "<B>" & columnName & "</B>"

                container.Controls.Add(lc)

            Case DataControlRowType.DataRow

                Dim tb As New HtmlInputCheckBox
                tb.ID = cId

                ' The row's data item is only available during binding, so the check is deferred
                ' to this handler.
                AddHandler tb.DataBinding, AddressOf CheckBoxDataBinding

                container.Controls.Add(tb)

        End Select

    End Sub

    Private Sub CheckBoxDataBinding(ByVal sender As Object, ByVal e As EventArgs)

        Dim cb As HtmlInputCheckBox = CType(sender, HtmlInputCheckBox)
        Dim row As GridViewRow = CType(cb.NamingContainer, GridViewRow)
        ' A DBNull value's ToString gives an empty string, so the checkbox stays enabled; a value
        ' like "X" disables it.
        Dim value As String = DataBinder.Eval(row.DataItem, columnName).ToString

        If value <> String.Empty Then
            cb.Attributes("Disabled") = "Disabled"
        End If
    End Sub

End Class
