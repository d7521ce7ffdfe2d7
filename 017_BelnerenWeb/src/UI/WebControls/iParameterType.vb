' Names four parameter kinds with fixed values 0 to 3.
Namespace UI.WebControls
Public Enum iParameterType
    ''' <summary>
    ''' Brackets allow the keyword Const as a member name.
    ''' </summary>
    [Const] = 0
    ControlValue = 1
    ReturnValue = 2
    DialogArgments = 3
End Enum

End Namespace
