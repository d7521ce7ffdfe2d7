Imports Belneren.Tests.Grid

Namespace Toolbar
    ''' <summary>
    ''' The test program TBT01 in the site's metadata store (in memory): its form gid TBT01f and its
    ''' list gid TBT01g on the company table comp, as a module's program has them.
    ''' </summary>
    Friend NotInheritable Class ToolbarProgram
        Private Shared _Added As Boolean

        Public Shared Function Host() As GridHost
            Dim h As GridHost = GridSite.Host
            If Not _Added Then
                h.AddMetadata("apmodel", New String(,) {{"pgid", "TBT01"}, {"pid", "ACT"}, {"name", "Companies"}, {"isdisplay", "1"}, {"qrycheck", "1"}, {"inscheck", "1"},
                    {"updcheck", "1"}, {"delcheck", "1"}, {"rptcheck", "1"}, {"dinscheck", "1"}, {"dupdcheck", "1"}, {"ddelcheck", "1"}})
                For Each formtype As String In New String() {"f", "g"}
                    h.AddMetadata("apmodelg", New String(,) {{"gid", "TBT01" & formtype}, {"pgid", "TBT01"}, {"pid", "ACT"}, {"tbname", "comp"}, {"formtype", formtype}})
                Next
                _Added = True
            End If
            Return h
        End Function
    End Class
End Namespace
