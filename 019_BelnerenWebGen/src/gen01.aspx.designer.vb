Option Strict On
Option Explicit On

Partial Public Class gen01
End Class
