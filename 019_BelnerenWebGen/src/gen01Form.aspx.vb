Imports System.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Core
Imports Belneren.Web.UI
Partial Public Class gen01Form
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Starts as Nothing per page instance, so nothing persists between requests.
    ''' </summary>
    Private tt As String

End Class
