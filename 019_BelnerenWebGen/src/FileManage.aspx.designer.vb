Option Strict On
Option Explicit On

Partial Public Class FileManage
End Class
