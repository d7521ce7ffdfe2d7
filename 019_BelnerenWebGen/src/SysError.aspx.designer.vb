Option Strict On
Option Explicit On


Partial Public Class SysError

    '''<summary>
    '''generate_batch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents generate_batch As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iBatchToolBar

    '''<summary>
    '''IDataGrid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents IDataGrid1 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''DelBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents DelBtn As Global.System.Web.UI.WebControls.Button
End Class
