' Builds a page holding a tree of groups and their fields, where each field link calls a
' client-side script. On the first request, Page_Load copies the request parameters into page
' controls and calls bindTree. bindTree uses those controls to pick groups by page type, adds one
' root node per group, then adds that group's fields as child nodes whose links call TrFieldShow.
' The trFunction DataBound handler rewrites third-level node links in the same way to call
' TrFunctionShow. Both run only on the initial request, not on postback.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data

Partial Public Class setJavaScript
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Request values are copied only on the first load. On postback the controls keep their
        ' own values and bindTree is not called again.
        If Not IsPostBack Then
            gid.iValue = Request("gid")
            pgid.iValue = Request("pgid")
            codeft.iValue = Request("codeft")
            fid.iValue = Request("fid")
            pagetype.iValue = Request("pagetype")
            forproperty.iValue = Request("forproperty")
            codept.Value = Belneren.Web.DataAccess.ModularService.GetPageType(pgid.iValue)

            ' The forproperty control is disabled for the bgm, gm and bc page types and enabled
            ' for every other type.
            If pagetype.iValue = "bgm" Or pagetype.iValue = "gm" Or pagetype.iValue = "bc" Then
                forproperty.Enabled = False
            Else
                forproperty.Enabled = True
            End If
            bindTree()
        End If
    End Sub

    Private Sub bindTree()
        Dim dv As DataView
        Dim where As String
        Dim codept As String

        ' The filter picks which groups become root nodes. For example, pagetype "f", pgid "P1"
        ' and gid "G1" give gid='P1f' or gid='G1'. An unknown page type uses 1=2, which matches no
        ' row and leaves the tree empty.
        If pagetype.iValue = "f" Then
            where = "gid='" & FilterLiteral(pgid.iValue) & "f' or gid='" + FilterLiteral(gid.iValue) & "'"
        ElseIf pagetype.iValue = "bf" Then
            where = "gid='" & FilterLiteral(pgid.iValue) & "bf' or gid='" & FilterLiteral(gid.iValue) & "'"
        ElseIf pagetype.iValue = "bgm" Then
            where = "gid='" & FilterLiteral(pgid.iValue) & "f' or gid='" + FilterLiteral(gid.iValue) + "'"
        ElseIf pagetype.iValue = "gm" Then
            where = "gid='" & FilterLiteral(gid.iValue) & "'"
        ElseIf pagetype.iValue = "bc" Or pagetype.iValue = "rq" Then
            where = "gid='" & FilterLiteral(gid.iValue) & "'"
        Else
            where = "1=2"
        End If

        ' Groups are sorted by gid. Each root node keeps the group's formtype in Target so the
        ' second loop can reuse it as the field type in the script call.
        dv = iXmlProvider.GetDataView("apmodelg", where, "gid asc")
        For Each drv As DataRowView In dv
            Dim node As New TreeNode
            node.Text = drv("gid")
            node.Value = drv("gid")
            node.Target = drv("formtype")
            trField.Nodes.Add(node)
        Next
        ' This local codept comes from the apmodel record for pgid. It is separate from the page's
        ' codept control set in Page_Load.
        codept = iXmlProvider.SelectSingleRecord("apmodel", pgid.iValue)("codept")
        For i As Integer = 0 To trField.Nodes.Count - 1
            Dim subgid As String = trField.Nodes(i).Value
            Dim subtype As String = trField.Nodes(i).Target
            Dim strjs As String
            ' Groups other than the current gid pass 'head' as the third script argument, and the
            ' current group passes an empty string.
            If subgid <> gid.iValue Then
                strjs = "javascript:TrFieldShow('" & codept & "','" + subtype + "','head','"
            Else
                strjs = "javascript:TrFieldShow('" & codept & "','" + subtype + "','','"
            End If
            ' Pages of type rq read their fields from apfieldquery instead of apfield. Both are
            ' ordered by porder.
            If pagetype.iValue = "rq" Then
                dv = iXmlProvider.GetDataView("apfieldquery", "gid='" & FilterLiteral(subgid) & "'", "porder")
            Else
                dv = iXmlProvider.GetDataView("apfield", "gid='" & FilterLiteral(subgid) & "'", "porder")
            End If
            For Each drv As DataRowView In dv
                Dim subnode As New TreeNode
                subnode.Text = drv("fname") + "-" + drv("fid")
                subnode.Value = subgid + "." + drv("fid")
                ' For example, codept "C", formtype "T" and fid "F1" on a non-current group give
                ' javascript:TrFieldShow('C','T','head','F1').
                subnode.NavigateUrl = strjs + drv("fid") + "')" '頁面
                trField.Nodes(i).ChildNodes.Add(subnode)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Doubles single quotes so a value stays inside its quoted filter literal, so O'K becomes
    ''' O''K. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function
    '資料繫結展開數
    Private Sub trFunction_DataBound(ByVal sender As Object, ByVal e As System.EventArgs) Handles trFunction.DataBound
        ' Under each top node, a child whose Text is "Head" passes 'head' to TrFunctionShow and
        ' any other child passes an empty string. Each grandchild link ends with that grandchild's
        ' own Value.
        If Not IsPostBack Then
            For i As Integer = 0 To trFunction.Nodes.Count - 1
                Dim strJS As String
                For j As Integer = 0 To trFunction.Nodes(i).ChildNodes.Count - 1
                    If trFunction.Nodes(i).ChildNodes(j).Text = "Head" Then
                        strJS = "javascript:TrFunctionShow('head','"
                    Else
                        strJS = "javascript:TrFunctionShow('','"
                    End If
                    For k As Integer = 0 To trFunction.Nodes(i).ChildNodes(j).ChildNodes.Count - 1
                        trFunction.Nodes(i).ChildNodes(j).ChildNodes(k).NavigateUrl = strJS + trFunction.Nodes(i).ChildNodes(j).ChildNodes(k).Value + "')" '頁面
                    Next
                Next
            Next
        End If
    End Sub
End Class
