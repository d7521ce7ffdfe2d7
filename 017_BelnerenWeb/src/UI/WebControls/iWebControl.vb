Imports System.Web.UI

Namespace UI.WebControls
''' <summary>
''' Controls implementing this use UpdatePanel from ASP.NET AJAX, which needs a ScriptManager on the
''' page for partial updates to work.
''' </summary>
Public Interface iWebControl

    ''' <summary>
    ''' Adding any member to this interface breaks every class that implements it.
    ''' </summary>
    Property iValue() As String 'iValue属性用于获取或者设置控件的信息
    ''' <summary>
    ''' 标题
    ''' </summary>
    ''' <remarks></remarks>
    Property Title As String
    ''' <summary>
    ''' 只读
    ''' </summary>
    Property [ReadOnly] As Boolean
    ''' <summary>
    ''' Ajax更新面板
    ''' </summary>
    ''' <remarks></remarks>
    Property iUpdatePanel As UpdatePanel
    ''' <summary>
    '''注册客户端脚本块
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="ScriptContent"></param>
    ''' <remarks></remarks>
    Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String)
    ''' <summary>
    ''' 移除客户端脚本块
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Sub RemoveClientScriptBlock(ByVal id As String)
    ''' <summary>
    '''注册客户端脚本
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="ScriptContent"></param>
    ''' <remarks></remarks>
    Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String)
    ''' <summary>
    ''' 移除客户端脚本
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Sub RemoveStartupScript(ByVal id As String)

    ''' <summary>
    ''' 注册脚本引用
    ''' </summary>
    ''' <remarks></remarks>
    Sub RegisterScript()

    ''' <summary>
    ''' The control's own ID, ClientID and Page, for callers that hold only the interface.
    ''' </summary>
    ReadOnly Property ID() As String
    ReadOnly Property ClientID() As String
    ReadOnly Property Page() As Page


End Interface
End Namespace
