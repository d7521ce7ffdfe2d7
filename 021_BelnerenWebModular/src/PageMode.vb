''' <summary>
''' Names a form page's state: unset, adding a new record, or editing one.
''' </summary>
Public Enum PageMode As Integer
    NoSet = 0
    Add = 1
    Edit = 2
End Enum
