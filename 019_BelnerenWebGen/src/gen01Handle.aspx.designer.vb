Option Strict On
Option Explicit On

Partial Public Class gen01Handle

End Class
