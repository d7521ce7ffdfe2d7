' Lets the user either pick an existing entry from the opid list or enter a new one in the pid,
' name and porder inputs, then sends them to genw_model1.aspx with that pid. The list is filled
' once from approcess, sorted by porder. btnsave either redirects at once for a picked entry, or
' first inserts panel1 into gen01process. Changing the selection locks or unlocks the new-entry
' inputs to match the path btnsave will take.
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls

Public Class genw01
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ' Leaves out the row whose pid is GEN. Binding runs only on the first request, so the
            ' list keeps its items across postbacks.
            Dim wh As String = "pid<>'GEN'"
            opid.DataBind(iXmlProvider.GetDataView("approcess", wh, "porder asc"), True, iItemType.ItemIsString, "")
        End If
    End Sub


    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        ' A picked list entry wins: the inputs are ignored and nothing is saved.
        If opid.iValue <> "" Then
            Response.Redirect("genw_model1.aspx?pid=" + opid.iValue)
        ElseIf pid.iValue <> "" Then
            If name.iValue <> "" Then
                Try
                    ' Any failure of this insert goes to the Catch, which reports the error raised.
                    iXmlProcess.db_Insert(panel1, "gen01process")
                    Label1.Text = "存档成功！"
                    ' An empty filter reloads every row, so the one just inserted is in the list
                    ' before it is selected.
                    opid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True, iItemType.ItemIsString, "")
                    opid.iValue = pid.iValue
                    Response.Redirect("genw_model1.aspx?pid=" + opid.iValue)
                Catch oEx As Exception
                    Label1.Text = "存档失败！系统代号 :" + System.Web.HttpUtility.HtmlEncode(pid.iValue) + " " + System.Web.HttpUtility.HtmlEncode(oEx.Message)
                End Try
            Else
                Label1.Text = "请输入系统名称!"
            End If

        Else
            Label1.Text = "请选择或输入系统代号!"
        End If
    End Sub

    Private Sub opid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opid.SelectedIndexChanged
        If opid.iValue <> "" Then
            ' Locks the inputs while an entry is picked, because btnsave would ignore them.
            pid.Enabled = False : name.Enabled = False : porder.Enabled = False
        Else
            pid.Enabled = True : name.Enabled = True : porder.Enabled = True
        End If
    End Sub
End Class
