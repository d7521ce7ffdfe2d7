Namespace UI.WebControls
''' <summary>
''' Detail is 0, so an unset field reads as Detail.
''' </summary>
Public Enum iReportType
    ''' <summary>
    ''' 详单
    ''' </summary>
    ''' <remarks></remarks>
    Detail

    ''' <summary>
    ''' 分组式报表
    ''' </summary>
    ''' <remarks></remarks>
    Group

    ''' <summary>
    ''' 报表和查询条件在一页
    ''' </summary>
    ''' <remarks></remarks>
    SinglePage
End Enum

''' <summary>
''' Dialog is 0 and so is the default mode.
''' </summary>
Public Enum iDialogMode
    Dialog
    Open
End Enum

Public Enum iDialogType
    Style
    JavaScript
    SqlScript
    Other
End Enum

End Namespace
