namespace Asset {
    
    
    public partial class ClassReportPage {
        
        /// <summary>
        /// form1 control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        
        /// <summary>
        /// btn control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iReportToolBar btn;
        
        /// <summary>
        /// inclasshid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iDropDownList inclasshid;
        
        /// <summary>
        /// begmeansid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBox begmeansid;
        
        /// <summary>
        /// endmeansid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBox endmeansid;
        
        /// <summary>
        /// inmeansname control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBox inmeansname;
        
        /// <summary>
        /// compid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        
        /// <summary>
        /// iReport1 control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iReport iReport1;
    }
}
