' Builds permission objects for a program by loading its model row through
' ModularService.GetApModel and concatenating the row's flag columns. The column order in each
' factory matches the positions that AccessBatch, AccessReport, AccessWork or AccessNormal
' decodes. Only GetRightNormal turns DBNull columns into "0"; the other factories concatenate the
' column values as they are.
Imports System
Imports System.Data
Imports System.Web.HttpContext
Imports Belneren.Web.DataAccess
Namespace Access
Public Class AccessProgram
    Public Shared Function GetRightBatch(ByVal ProgamID As String) As AccessBatch
        Dim drModel As DataRow = ModularService.GetApModel(ProgamID)
        ' updcheck goes to position 1 (execute), qrycheck to position 2 (query) and isDisplay to
        ' position 3 (display), matching AccessBatch.
        Dim _RightString As String = drModel("updcheck") + drModel("qrycheck") + drModel("isDisplay")
        drModel = Nothing
        Return New AccessBatch(_RightString)
    End Function

    Public Shared Function GetRightReport(ByVal ProgamID As String) As AccessReport
        Dim drModel As DataRow = ModularService.GetApModel(ProgamID)
        ' qrycheck maps to query, rptcheck to print and updcheck to export. The literal "1" fills
        ' position 4, which AccessReport does not decode, and isDisplay lands on position 5
        ' (display).
        Dim _RightString As String = drModel("qrycheck") + drModel("rptcheck") + drModel("updcheck") + "1" + drModel("isDisplay")
        drModel = Nothing
        Return New AccessReport(_RightString)
    End Function

    Public Shared Function GetRightWork(ByVal ProgamID As String) As AccessWork
        Dim drModel As DataRow = ModularService.GetApModel(ProgamID)
        ' The literal "1" sits at position 5, which AccessWork reads as Clear, so Clear is granted
        ' whenever the four preceding columns are one character each. rptcheck then lands on
        ' Export, and dinscheck, dupdcheck and ddelcheck land on the detail add, save and delete
        ' flags.
        Dim _RightString As String = drModel("qrycheck") + drModel("inscheck") + drModel("updcheck") + drModel("delcheck") + "1" _
        + drModel("rptcheck") + drModel("dinscheck") + drModel("dupdcheck") + drModel("ddelcheck") + drModel("isDisplay")
        drModel = Nothing
        Return New AccessWork(_RightString)
    End Function

    Public Shared Function GetRightNormal(ByVal [DataSchema] As String) As AccessNormal
        Dim drModel As DataRow = ModularService.GetApModel(DataSchema)
        ' A DBNull column counts as denied; otherwise the stored flag value is kept.
        Dim qrycheck As String = IIf(IsDBNull(drModel("qrycheck")), "0", drModel("qrycheck").ToString())
        Dim delcheck As String = IIf(IsDBNull(drModel("delcheck")), "0", drModel("delcheck").ToString())
        Dim rptcheck As String = IIf(IsDBNull(drModel("rptcheck")), "0", drModel("rptcheck").ToString())
        Dim inscheck As String = IIf(IsDBNull(drModel("inscheck")), "0", drModel("inscheck").ToString())
        Dim updcheck As String = IIf(IsDBNull(drModel("updcheck")), "0", drModel("updcheck").ToString())
        Dim dinscheck As String = IIf(IsDBNull(drModel("dinscheck")), "0", drModel("dinscheck").ToString())
        Dim ddelcheck As String = IIf(IsDBNull(drModel("ddelcheck")), "0", drModel("ddelcheck").ToString())
        Dim dupdcheck As String = IIf(IsDBNull(drModel("dupdcheck")), "0", drModel("dupdcheck").ToString())
        Dim isDisplay As String = IIf(IsDBNull(drModel("isDisplay")), "0", drModel("isDisplay").ToString())
        drModel = Nothing
        ' This string has nine positions, but AccessNormal reads only the first five. As a result,
        ' dinscheck, dupdcheck, ddelcheck and isDisplay do not change the returned permissions.
        Dim RightString As String = qrycheck & inscheck & updcheck & delcheck & rptcheck & dinscheck & dupdcheck & ddelcheck & isDisplay
        Return New AccessNormal(RightString)
    End Function

End Class
End Namespace
