Option Strict On
Option Explicit On


Partial Public Class genw_modelg2

End Class
