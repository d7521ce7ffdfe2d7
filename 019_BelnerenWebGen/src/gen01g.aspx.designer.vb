Partial Public Class gen01g

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為欄位宣告 (位於設計工具可載入檔案中)。
    '''最好將此設定為有密集存取時的區域變數。
    '''</remarks>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為欄位宣告 (位於設計工具可載入檔案中)。
    '''最好將此設定為有密集存取時的區域變數。
    '''</remarks>
    Protected WithEvents ScriptManager1 As System.Web.UI.ScriptManager
End Class
