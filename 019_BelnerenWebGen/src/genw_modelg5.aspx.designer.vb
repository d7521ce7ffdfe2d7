Option Strict On
Option Explicit On


Partial Public Class genw_modelg5

End Class
