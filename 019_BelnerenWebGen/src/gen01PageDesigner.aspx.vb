Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility


Partial Class gen01PageDesigner
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled in Page_Load from the apmodelg record: "0" when the column is null or empty,
    ''' otherwise the stored value. The generated script uses it both as the style argument and as a
    ''' cell index.
    ''' </summary>
    Public ReportStyle As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then

            Dim gid As String = Request("gid")
            Dim dr As DataRow
            ' Loads the apmodelg row for the gid query value. The same gid also gives the pgid
            ' through ModularService.GetPgid.
            dr = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(gid), gid)
            ReportStyle = IIf(IsDBNull(dr("ReportStyle")), "0", dr("ReportStyle"))


            ' Gets every tab row for this gid. The gid is passed through QuoteFilterValue so it
            ' can sit inside the quoted filter literal.
            Dim drtabs() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelgtab", ModularService.GetPgid(gid), "gid='" + QuoteFilterValue(gid) + "'")


            ' The script declares _fields and areaList first. Each tab in the loop below then
            ' resets _fields and adds one areaList entry.
            Dim jsStr As String = "var _fields;areaList = new Array();" + vbCrLf
            Dim k As Integer = 0, tdj As Integer = 0
            ' An empty stored style is treated like a null one, so only a non-"0" style builds the
            ' tab list.
            If ReportStyle = "" Then
                ReportStyle = "0"
            End If
            If ReportStyle <> "0" Then
                For Each drtab As DataRow In drtabs
                    ' tdj is reset for each tab and adds up that tab's field colspans. For
                    ' example, fields with colspan 1, 2 and 1 give tabcps "4".
                    tdj = 0
                    Dim drs() As DataRow
                    ' Fetches the fields that belong to both this gid and the current tab.
                    drs = iXmlProvider.SelectRecordsRunTime("apfield", "", "gid='" & QuoteFilterValue(gid) & "' and tabid='" + QuoteFilterValue(Convert.ToString(drtab("tabid"))) + "'")
                    jsStr &= "_fields=new Array();" + vbCrLf
                    For Each dr1 As DataRow In drs
                        jsStr += "_fields.push({fid:""" + dr1("fid") + """,fname:""" + dr1("fname") + """,colspan:""" + dr1("colspan").ToString() + """,porder:""" + dr1("porder") + """});" + vbCrLf
                        tdj += CInt(dr1("colspan"))
                    Next
                    ' Each entry is keyed by tabid. It carries the tab's num as colspan, its
                    ' title, its style, the _fields array just built and the summed tabcps.
                    jsStr += "areaList[""" + drtab("tabid") + """]={index: '" + k.ToString() + "', colspan: '" + drtab("num").ToString() + "', tabid: '" + drtab("tabid") + "', tabtitle: '" + drtab("tabtitle") + "', fields: _fields, style: """ + drtab("tabstyle") + """,tabcps:""" + tdj.ToString() + """}" + vbCrLf
                Next
                ' ReportStyle is inserted unquoted as the cell index, so it must be a numeric
                ' string. For example, "2" targets cells[2] of the layoutTable's first row.
                jsStr &= "generateFieldSet(""" + ReportStyle + """,document.getElementById(""layoutTable"").rows[0].cells[" + ReportStyle + "]);" + vbCrLf
                ' Both branches register under the same type and the key "xf", so one startup
                ' script is emitted per first load.
                ClientScript.RegisterStartupScript(GetType(String), "xf", jsStr, True)
            Else
                jsStr = "generateFieldSet(""" + ReportStyle + """,document.getElementById(""layoutTable"").rows[0].cells[" + ReportStyle + "]);" + vbCrLf
                ' For style "0", the script that is registered calls tdClick on the first cell of
                ' the layout table.
                jsStr = "tdClick('0',document.getElementById('layoutTable').rows[0].cells[0]);"
                ClientScript.RegisterStartupScript(GetType(String), "xf", jsStr, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' filter literal; for example, O'Neil
    ''' becomes O''Neil. Nothing returns an empty string.
    ''' </summary>
    Private Shared Function QuoteFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function

End Class
