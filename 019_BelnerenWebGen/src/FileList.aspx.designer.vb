Option Strict On
Option Explicit On

Partial Public Class FileList

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''type 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents type As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''dirpath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dirpath As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''orderBy 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents orderBy As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''control 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents control As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''copefile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents copefile As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''controlType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents controlType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''filename 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents filename As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''pasteState 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pasteState As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''dircount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dircount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''fileListTable 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents fileListTable As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''ListHeader 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ListHeader As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''selectStr 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents selectStr As Global.System.Web.UI.HtmlControls.HtmlInputText
End Class
