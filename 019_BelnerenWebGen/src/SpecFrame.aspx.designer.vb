Partial Public Class SpecFrame
End Class
