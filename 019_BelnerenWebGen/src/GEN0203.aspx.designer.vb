Option Strict On
Option Explicit On

Partial Public Class GEN0203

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
    '''table5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents table5 As Global.System.Web.UI.HtmlControls.HtmlTable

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
    '''ExportBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ExportBtn As Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''ExportBtn2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ExportBtn2 As Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''apmodelGrid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents apmodelGrid As Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''DataRportHeader 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DataRportHeader As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''btnhandle1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''其修改需要移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnhandle1 As Global.System.Web.UI.UserControl
End Class
