Imports System.Web.UI

Namespace Utility
   ''' <summary>
   ''' No explicit values, so members number 0 to 3 in declaration order; inserting or reordering
   ''' shifts them.
   ''' </summary>
   Public Enum ExportFormat
        ''' <summary>
        ''' Excel
        ''' </summary>
        ''' <remarks></remarks>
        Excel
        ''' <summary>
        ''' Word
        ''' </summary>
        ''' <remarks></remarks>
        Word
        ''' <summary>
        ''' Text
        ''' </summary>
        ''' <remarks></remarks>
        Text
        ''' <summary>
        ''' Html
        ''' </summary>
        ''' <remarks></remarks>
        Html
    End Enum
End Namespace
