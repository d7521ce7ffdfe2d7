' Builds the main menu page. It reads up to five of the current user's shortcut favourites,
' resolves each page id to a display name, and fills the table cells fav1 to fav5 with a short
' label, a tooltip and a client-side onclick. Afterwards it hides the welcome iframe when no
' DefaultDeskTop setting is configured.
Imports System.Configuration
Imports System.Web.UI
Imports Belneren.Web.DataAccess

Public Class mainmenu
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the trimmed DefaultDeskTop setting and is public so the page markup can read it.
    ''' </summary>
    Public desktop As String = ""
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

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iDb As BaseDataProvider = DbSelector.GetDbClass
        'get top 5 favariates
        Dim dtfav As DataTable
        ' Each branch caps the result at five rows using that backend's own syntax (TOP 5,
        ' rownum<6, LIMIT 5). Single quotes in the user id are doubled before being placed in the
        ' literal.
        If DbSelector.DataBaseType = DbSelector.DBType.SQLSERVER Then
            dtfav = iDb.GetDataTable("select top 5 pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1'")
        ElseIf DbSelector.DataBaseType = DbSelector.DBType.ORACLE Then
            dtfav = iDb.GetDataTable("select pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1' and rownum<6 ")
        ElseIf DbSelector.DataBaseType = DbSelector.DBType.PgSql Then
            dtfav = iDb.GetDataTable("select pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1' limit 5")
        End If

        ' The empty default gives each row a blank pgname until the loop below fills it from the
        ' apmodel record's "name".
        Dim dcol As New DataColumn("pgname", GetType(String))
        dcol.DefaultValue = ""
        dtfav.Columns.Add(dcol)
        For Each dr As DataRow In dtfav.Rows
            dr("pgname") = iXmlProvider.SelectSingleRecord("apmodel", dr("pgid"))("name")
        Next
        ' n maps row order to cells: the first row goes to fav1, the second to fav2, and so on.
        ' Any row past the fifth matches no Case and is ignored.
        Dim n As Integer = 1
        For Each dr As DataRow In dtfav.Rows

            Select Case n
                Case 1
                    ' dr(0) is the selected pgid, and dr(1) is the pgname column added above.
                    loadpg(fav1, dr(0), dr(1))
                Case 2
                    loadpg(fav2, dr(0), dr(1))
                Case 3
                    loadpg(fav3, dr(0), dr(1))
                Case 4
                    loadpg(fav4, dr(0), dr(1))
                Case 5
                    loadpg(fav5, dr(0), dr(1))
            End Select
            n = n + 1
        Next

        dtfav.Dispose()
        iDb.Dispose()

        desktop = Trim(ConfigurationSettings.AppSettings("DefaultDeskTop"))
        ' With no desktop configured, the startup script hides the welcomeiframe element once the
        ' page loads.
        If desktop = "" Then
            Dim _ScriptString As String
            _ScriptString = "<script language='javascript'>" + vbCrLf
            _ScriptString += "   document.all.welcomeiframe.style.display='none'" + vbCrLf
            _ScriptString += "</script>" + vbCrLf
            Me.Page.RegisterStartupScript("HideDeskTop", _ScriptString)
        End If

    End Sub
    Private Sub loadpg(ByVal fav As HtmlControls.HtmlTableCell, ByVal pgid As String, ByVal pgname As String)
        ' The label keeps only the first eight characters, so "Purchase Orders" shows as
        ' "Purchase", while the title tooltip keeps the full name.
        fav.InnerText = Left(pgname, 8)
        fav.Attributes("title") = pgname

        ' The page type chooses which handler string goes into the client-side loadpg call.
        Dim codept As String = ModularService.GetPageType(pgid)
        Dim pghandle As String = "javascript:loadpg('" & ModularService.GetPgHandle(codept)
        ' Backslashes are escaped before quotes so the escape characters added for quotes are not
        ' doubled. For example, O'Brien\x becomes O\'Brien\\x inside the JavaScript string.
        pghandle += "','" & pgid & "','" & Replace(Replace(pgname, "\", "\\"), "'", "\'") & "')"
        fav.Attributes("onclick") = pghandle
    End Sub

End Class
