namespace DorviRix.Store {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetBookmarksResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public BookmarkResult[] GetBookmarksResult;
        
        public GetBookmarksResponseBody() {
        }
        
        public GetBookmarksResponseBody(BookmarkResult[] GetBookmarksResult) {
            this.GetBookmarksResult = GetBookmarksResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetBookmarkByIDRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string LoginKey;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public int Bookmark;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string UserHostAddress;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string BrowserType;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string MachineName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string UrlHost;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public int UrlPort;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=7)]
        public string URL;
        
        public GetBookmarkByIDRequestBody() {
        }
        
        public GetBookmarkByIDRequestBody(string LoginKey, int Bookmark, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL) {
            this.LoginKey = LoginKey;
            this.Bookmark = Bookmark;
            this.UserHostAddress = UserHostAddress;
            this.BrowserType = BrowserType;
            this.MachineName = MachineName;
            this.UrlHost = UrlHost;
            this.UrlPort = UrlPort;
            this.URL = URL;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetBookmarkByIDResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public BookmarkResult GetBookmarkByIDResult;
        
        public GetBookmarkByIDResponseBody() {
        }
        
        public GetBookmarkByIDResponseBody(BookmarkResult GetBookmarkByIDResult) {
            this.GetBookmarkByIDResult = GetBookmarkByIDResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetBookmarkByNameRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string LoginKey;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string Bookmark;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string UserHostAddress;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string BrowserType;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string MachineName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string UrlHost;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=6)]
        public int UrlPort;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=7)]
        public string URL;
        
        public GetBookmarkByNameRequestBody() {
        }
        
        public GetBookmarkByNameRequestBody(string LoginKey, string Bookmark, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL) {
            this.LoginKey = LoginKey;
            this.Bookmark = Bookmark;
            this.UserHostAddress = UserHostAddress;
            this.BrowserType = BrowserType;
            this.MachineName = MachineName;
            this.UrlHost = UrlHost;
            this.UrlPort = UrlPort;
            this.URL = URL;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetBookmarkByNameResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public BookmarkResult GetBookmarkByNameResult;
        
        public GetBookmarkByNameResponseBody() {
        }
        
        public GetBookmarkByNameResponseBody(BookmarkResult GetBookmarkByNameResult) {
            this.GetBookmarkByNameResult = GetBookmarkByNameResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute()]
    public partial class GetCallerInfoRequestBody {
        
        public GetCallerInfoRequestBody() {
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class GetCallerInfoResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string GetCallerInfoResult;
        
        public GetCallerInfoResponseBody() {
        }
        
        public GetCallerInfoResponseBody(string GetCallerInfoResult) {
            this.GetCallerInfoResult = GetCallerInfoResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="Store.StoreSoap")]
    public interface StoreSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Logout", ReplyAction="*")]
        LogoutResponse Logout(LogoutRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Login", ReplyAction="*")]
        LoginResponse Login(LoginRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoginWithSysID", ReplyAction="*")]
        LoginWithSysIDResponse LoginWithSysID(LoginWithSysIDRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoginByEmail", ReplyAction="*")]
        LoginByEmailResponse LoginByEmail(LoginByEmailRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoginByEmailWithSysID", ReplyAction="*")]
        LoginByEmailWithSysIDResponse LoginByEmailWithSysID(LoginByEmailWithSysIDRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoginByEmailX2", ReplyAction="*")]
        LoginByEmailX2Response LoginByEmailX2(LoginByEmailX2Request request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoginByEmailWithSysIDX2", ReplyAction="*")]
        LoginByEmailWithSysIDX2Response LoginByEmailWithSysIDX2(LoginByEmailWithSysIDX2Request request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/Verify", ReplyAction="*")]
        VerifyResponse Verify(VerifyRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetLicences", ReplyAction="*")]
        GetLicencesResponse GetLicences(GetLicencesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SaveBookmark", ReplyAction="*")]
        SaveBookmarkResponse SaveBookmark(SaveBookmarkRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RemoveBookmark", ReplyAction="*")]
        RemoveBookmarkResponse RemoveBookmark(RemoveBookmarkRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetBookmarks", ReplyAction="*")]
        GetBookmarksResponse GetBookmarks(GetBookmarksRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetBookmarkByID", ReplyAction="*")]
        GetBookmarkByIDResponse GetBookmarkByID(GetBookmarkByIDRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetBookmarkByName", ReplyAction="*")]
        GetBookmarkByNameResponse GetBookmarkByName(GetBookmarkByNameRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCallerInfo", ReplyAction="*")]
        GetCallerInfoResponse GetCallerInfo(GetCallerInfoRequest request);
    }
}
