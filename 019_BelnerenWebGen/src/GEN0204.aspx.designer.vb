Option Strict On
Option Explicit On

Partial Public Class GEN0204

    '''<summary>
    '''generate_batch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents generate_batch As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn As Belneren.Web.UI.WebControls.iBatchToolBar

    '''<summary>
    '''ILiteral1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral1 As Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pid As Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Grid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Grid1 As Belneren.Web.UI.WebControls.iDataGrid
End Class
