Partial Public Class gen01Form
    Inherits System.Web.UI.Page

End Class
