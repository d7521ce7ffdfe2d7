Partial Public Class genw_modelg1
End Class
