Option Strict On
Option Explicit On

Partial Public Class SysErrorDetail

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Content 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Content As Global.Belneren.Web.UI.WebControls.iLabel
End Class
