Option Strict On
Option Explicit On


Partial Public Class CrReportViewer

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.CrReport.ToolBarCR

    '''<summary>
    '''CRV 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，從設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents CRV As Global.CrystalDecisions.Web.CrystalReportViewer
End Class
