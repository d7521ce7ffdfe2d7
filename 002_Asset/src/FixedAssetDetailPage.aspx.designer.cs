namespace Asset {
    
    
    public partial class FixedAssetDetailPage {
        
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
        protected global::Belneren.Web.Business.sDetailFormToolBar btn;
        
        /// <summary>
        /// Panel1 control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        
        /// <summary>
        /// compid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        
        /// <summary>
        /// meansid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden meansid;
        
        /// <summary>
        /// mntfixhid control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden mntfixhid;
        
        /// <summary>
        /// codeasi control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeasi;
        
        /// <summary>
        /// purchasedate control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxDate purchasedate;
        
        /// <summary>
        /// purchaseamt control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric purchaseamt;
        
        /// <summary>
        /// usefixed control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric usefixed;
        
        /// <summary>
        /// useperiod control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric useperiod;
        
        /// <summary>
        /// overmeasure control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric overmeasure;
        
        /// <summary>
        /// begdismonth control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxDate begdismonth;
        
        /// <summary>
        /// enddismonth control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxDate enddismonth;
        
        /// <summary>
        /// perioddis control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric perioddis;
        
        /// <summary>
        /// cumulatedis control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric cumulatedis;
        
        /// <summary>
        /// netvalue control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric netvalue;
        
        /// <summary>
        /// memo control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.WebControls.iTextBox memo;
        
        /// <summary>
        /// bodyno control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden bodyno;
    }
}
