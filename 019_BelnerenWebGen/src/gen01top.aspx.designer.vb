Option Strict On
Option Explicit On


Partial Public Class gen01top
End Class
