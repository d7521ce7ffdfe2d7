Partial Public Class UDHandler

    '''<summary>
    '''HEAD1 控制项
    '''</summary>
    '''<remarks>
    '''自动产生的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents HEAD1 As Global.System.Web.UI.HtmlControls.HtmlHead
End Class
