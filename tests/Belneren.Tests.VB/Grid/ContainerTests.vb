Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Xunit

Namespace Grid
    ''' <summary>
    ''' The container class of /common/pghandle*.aspx with the one control its markup gives it.
    ''' </summary>
    Public Class ContainerPage
        Inherits Belneren.Web.Modular.pghandle

        ''' <summary>
        ''' Frames is created and added to the page's controls before MyBase.OnInit. It therefore
        ''' exists when the base container class initializes and fills it; without it the container
        ''' would have no control for its frames.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            Frames = New Literal
            Controls.Add(Frames)
            MyBase.OnInit(e)
        End Sub
    End Class

    ''' <summary>
    ''' Programs of the page types (apmodel.codept) that no seeded program has, made as the designer makes
    ''' them (019 AddApmodeg: the groups per page type, formpage "headform"/"bodygrid,bodyform"/"bodyform"
    ''' for its frames), in the test site's metadata store (in memory), opened in the container the menu
    ''' links (ModularService.GetPgHandle).
    ''' </summary>
    <Collection("GridSite")>
    Public Class ContainerTests

        ''' <summary>
        ''' Registers program "CNT"+codept (for example CNT07) under ACT, with one apmodelg row per
        ''' row of groups. Each row gets gid pgid+suffix, formtype suffix and formpage from column
        ''' 1. The container that ModularService names for the codept is then rendered, and its
        ''' frames are returned as "name=src class;".
        ''' </summary>
        Private Shared Function ContainerFrames(ByVal host As GridHost, ByVal codept As String, ByVal groups As String(,)) As String
            Dim pgid As String = "CNT" & codept
            host.AddMetadata("apmodel", New String(,) {{"pgid", pgid}, {"pid", "ACT"}, {"name", pgid}, {"codept", codept}, {"isdisplay", "1"}})
            ' GetUpperBound(0) is the last row index, so two group rows give i = 0 and 1.
            For i As Integer = 0 To groups.GetUpperBound(0)
                host.AddMetadata("apmodelg", New String(,) {{"gid", pgid & groups(i, 0)}, {"pgid", pgid}, {"pid", "ACT"}, {"tbname", "apuser"}, {"formtype", groups(i, 0)}, {"formpage", groups(i, 1)}})
            Next
            ' The container file name comes from the page type alone. The test then checks that
            ' this file exists in the site's common folder.
            Dim container As String = ModularService.GetPgHandle(codept)
            Assert.True(File.Exists(Path.Combine(GridSite.Root, "common", container)), codept & ": " & container)
            ' The container page is served by the ContainerPage class, with pgid in the query
            ' string and no posted data.
            Dim html As String = host.Request(GetType(ContainerPage).AssemblyQualifiedName, "common/" & container & "?pgid=" & pgid, Nothing)
            Dim found As String = ""
            ' Only iframes whose attributes come in exactly this order (name, id, src,
            ' frameborder="0", class) are counted.
            For Each m As Match In Regex.Matches(html, "<iframe name=""([^""]*)"" id=""[^""]*"" src=""([^""]*)"" frameborder=""0"" class=""([^""]*)""")
                ' Every occurrence of pgid is replaced by "*", so one expected string fits any
                ' codept. For example, src "headgrid.aspx?gid=CNT06g" with name headgrid and class
                ' frameside gives "headgrid=headgrid.aspx?gid=*g frameside;".
                found &= m.Groups(1).Value & "=" & Replace(System.Net.WebUtility.HtmlDecode(m.Groups(2).Value), pgid, "*") & " " & m.Groups(3).Value & ";"
            Next
            Return found
        End Function

        <Theory>
        <InlineData("06", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;")>
        <InlineData("14", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;")>
        <InlineData("21", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;")>
        <InlineData("12", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;")>
        <InlineData("19", "headgrid=headgrid.aspx?gid=*g framerow;")>
        Public Sub HeadPagesOpenInTheirContainer(ByVal codept As String, ByVal frames As String)
            ' Head page types get a grid group g and a form group f. Page type 19 gets g alone,
            ' and its expected result is a single framerow frame.
            Dim groups As String(,) = {{"g", "headform"}, {"f", "bodygrid,bodyform"}}
            If codept = "19" Then groups = New String(,) {{"g", "headform"}}
            Assert.Equal(frames, ContainerFrames(GridSite.Host, codept, groups))
        End Sub

        <Theory>
        <InlineData("07", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;bodygrid=bodygrid.aspx?gid=*bg frameside;bodyform=bodyform.aspx?gid=*bf&npg=newload frameside;")>
        <InlineData("09", "headgrid=headgrid.aspx?gid=*g framerow;headform=headform.aspx?gid=*f&npg=newload framerow;bodygrid=bodygrid.aspx?gid=*bg framerow;bodyform=bodyform.aspx?gid=*bf&npg=newload framerow;")>
        <InlineData("10", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;bodygrid=bodygrid.aspx?gid=*bg frameside;bodyform=bodyform.aspx?gid=*bf&npg=newload frameside;")>
        <InlineData("11", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;bodygrid=bodygrid.aspx?gid=*bg frameside;bodyform=bodyform.aspx?gid=*bf&npg=newload frameside;")>
        <InlineData("17", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;bodygrid=bodygrid.aspx?gid=*bg frameside;")>
        <InlineData("20", "headgrid=headgrid.aspx?gid=*g frameside;formframe=headform.aspx?gid=*f&npg=newload frameside;bodygrid=bodygrid.aspx?gid=*bg frameside;")>
        Public Sub HeadAndBodyPagesOpenInTheirContainer(ByVal codept As String, ByVal frames As String)
            ' Head-and-body page types get four groups. Types 17 and 20 leave out bf, and their
            ' expected results end at the bodygrid frame.
            Dim groups As String(,) = {{"g", "headform"}, {"f", "bodygrid,bodyform"}, {"bg", "bodyform"}, {"bf", ""}}
            If codept = "17" Or codept = "20" Then groups = New String(,) {{"g", "headform"}, {"f", "bodygrid,bodyform"}, {"bg", "bodyform"}}
            Assert.Equal(frames, ContainerFrames(GridSite.Host, codept, groups))
        End Sub

        ' Report groups open the page their formpage names, else the criteria viewer of their kind.
        <Theory>
        <InlineData("04", "tj", "../RsReport/rsReportViewer.aspx", "report=../RsReport/rsReportViewer.aspx?gid=*tj framerow;")>
        <InlineData("08", "rs", "../RsReport/rsReportViewer.aspx", "report=../RsReport/rsReportViewer.aspx?gid=*rs framerow;")>
        <InlineData("05", "tj", "", "report=../sta/ReportForm.aspx?gid=*tj framerow;")>
        <InlineData("15", "cr", "", "report=../CrReport/CrReportViewerWithCretiria.aspx?gid=*cr framerow;")>
        Public Sub ReportPagesOpenThePageTheirFormpageNames(ByVal codept As String, ByVal formtype As String, ByVal formpage As String, ByVal frames As String)
            ' A single report group is registered with the formtype and formpage of the case. An
            ' empty formpage gets the default viewer of its formtype, as in the 05 and 15 cases.
            Assert.Equal(frames, ContainerFrames(GridSite.Host, codept, New String(,) {{formtype, formpage}}))
        End Sub

        ' The database function behind Business.getWhereString (the grid's filter by the user's group,
        ' company and user): one condition for each field the table has and a value is given for.
        <Fact>
        Public Sub WhereStringFiltersByTheFieldsTheTableHas()
            Dim host As GridHost = GridSite.Host
            ' apuser has all three fields and every value is given, so three conditions follow in
            ' the order the arguments give them.
            Assert.Equal(" and apuser.groupid = '01' and apuser.compid = '01' and apuser.userid = 'admin'", host.Scalar("select getwherestring('apuser','pop010101','groupid','01','compid','01','userid','admin')"))
            ' groupid is given empty, so it is skipped. products yields only the compid condition,
            ' while userid is left out even though it has a value.
            Assert.Equal(" and products.compid = '01'", host.Scalar("select getwherestring('products','por0101','groupid','','compid','01','userid','admin')"))
            ' For sample, no condition is produced and the result is an empty string.
            Assert.Equal("", host.Scalar("select getwherestring('sample','SAMPLE','groupid','01','compid','01','userid','admin')"))
        End Sub

    End Class
End Namespace
