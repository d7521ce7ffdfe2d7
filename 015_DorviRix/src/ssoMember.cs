/*
 * Store-member SSO client built on SSOBASE, talking to a SOAP store service through
 * StoreSoapClient. InitializeConstant supplies the cookie and appSettings names, RemoteVerify
 * turns a jky ticket into a VerifyData, and the Login variants send credentials plus client and
 * server details to the service. Each successful reply goes through Sub_Login, which writes the
 * login cookies and calls LoadLoginData; that method unprotects the XML, fills the mbrStore
 * through Load and decides admin rights from the store match and the licence count.
 */
using System;
using System.Text;
using System.Web;
using System.Web.Security;
using System.ServiceModel;
using System.Xml;
using DorviRix.Store;

namespace DorviRix
{
  /// <summary>
  /// Carries one verification or login outcome into SSOBASE.Verify and Sub_Login: LoginKey becomes
  /// the certificate cookie and XML the protected data cookie.
  /// </summary>
  public class VerifyData
  {
    public bool Result;
    public string Message;
    public string LoginKey;
    public string XML;
  }

  public class ssoMember : DorviRix.SSOBASE
  {
    private DorviRix.Store.StoreSoapClient _CLIENT;
    /// <summary>
    /// Initialized before the base constructor runs, so LoadLoginData called from Verify already
    /// has an object; Load and the logged-out paths replace it with a new one.
    /// </summary>
    private DorviRix.Store.mbrStore _Data = new DorviRix.Store.mbrStore();

    //constructor
    public ssoMember() : base() { }

    public ssoMember(string StoreID)
      : base(StoreID) { }

    public ssoMember(string StoreID, string SystemID)
      : base(StoreID, SystemID) { }


    /// <summary>
    /// Called from the base constructor before Verify; the login-data name is also the MachineKey
    /// purpose, so changing it makes existing data cookies unreadable.
    /// </summary>
    protected override void InitializeConstant()
    {
      _keyLoginData = "SSO/Store/Data";
      _keyLoginID = "SSO/Store/Certificate";
      _cfgErrorPage = "SSO/ErrorPage";
      _cfgLoginPage = "SSO/StoreLoginPage";
      _cfgLogoutPage = "SSO/StoreLogoutPage";
      _cfgSystemID = "SystemID";
    }

    /// <summary>
    /// Returns true whenever the data cookie can be read, whatever the admin outcome.
    /// </summary>
    protected override bool LoadLoginData()
    {
      int iLicences;
      //
      string LDC = LoginData;
      if (String.IsNullOrEmpty(LDC))
      {
        _Data = new DorviRix.Store.mbrStore();
        return false;
      }
      else
      {
        // Load throws on malformed XML or unconvertible numbers and dates; during construction
        // that ends on the SSO_1003 error page from Verify.
        Load(LDC);
        //
        if (StoreID.Equals(_Data.StoreID, StringComparison.OrdinalIgnoreCase))
        {
          // Admin is granted for a matching store unless the licence count is zero or a negative
          // other than -1: 5 or -1 grant it, 0 denies it, and int.MinValue from a failed
          // GetLicences denies it. With StoreID empty and no StoreID in the XML the IDs match, but
          // GetLicences then fails on the empty ID and returns int.MinValue.
          iLicences = GetLicences();
          if (!(iLicences != -1 && iLicences <= 0))
          {
            _IsAdmin = true;
          }
          else
          {
            _IsAdmin = false;
          }
        }
        else
        {
          _IsAdmin = false;
        }
        return true;
      }
    }

    /// <summary>
    /// Sends the ticket with the client address, browser type, server name, host, port and full
    /// URL, and copies the reply into a VerifyData for Verify.
    /// </summary>
    protected override VerifyData RemoteVerify(string LoginKey)
    {
      _CLIENT = new DorviRix.Store.StoreSoapClient();
      DorviRix.Store.StoreResult stoAll = _CLIENT.Verify(LoginKey,
        MyPage.Request.UserHostAddress, MyPage.Request.Browser.Type, MyPage.Server.MachineName, MyPage.Request.Url.Host, MyPage.Request.Url.Port, MyPage.Request.Url.OriginalString);
      VerifyData vd = new VerifyData();
      vd.Result = stoAll.Result;
      vd.Message = stoAll.ResultMessage;
      vd.LoginKey = stoAll.Data.LogID;
      vd.XML = stoAll.Data.XML;
      return vd;
    }

    /// <summary>
    /// Store-account login; the three Login variants each create a fresh client, map the reply
    /// through Sub_Login and turn any exception into false with the message kept in ErrorMessage.
    /// </summary>
    private bool Login(string StoreID, string UserName, string PassKey, string Password)
    {
      try
      {
        _CLIENT = new DorviRix.Store.StoreSoapClient();
        return Sub_Login(_CLIENT.LoginWithSysID(this.SystemID, StoreID, UserName, Password,
          MyPage.Request.UserHostAddress, MyPage.Request.Browser.Type, MyPage.Server.MachineName, MyPage.Request.Url.Host, MyPage.Request.Url.Port, MyPage.Request.Url.OriginalString));
      }
      catch (Exception ex)
      {
        _ErrorMessage = ex.Message;
        return false;
      }
    }

    /// <summary>
    /// Email login that sends SystemID but no StoreID.
    /// </summary>
    public bool Login(string Email, string Password)
    {
      try
      {
        _CLIENT = new DorviRix.Store.StoreSoapClient();
        return Sub_Login(_CLIENT.LoginByEmailWithSysID(this.SystemID, Email, Password,
          MyPage.Request.UserHostAddress, MyPage.Request.Browser.Type, MyPage.Server.MachineName,
          MyPage.Request.Url.Host, MyPage.Request.Url.Port, MyPage.Request.Url.OriginalString));
      }
      catch (Exception ex)
      {
        _ErrorMessage = ex.Message;
        return false;
      }
    }

    /// <summary>
    /// Needs StoreID before calling the service and sends it along with SystemID; without it, it
    /// returns false with a message and makes no call.
    /// </summary>
    public bool LoginWithPermit(string Email, string Password)
    {
      if (String.IsNullOrEmpty(StoreID))
      {
        _ErrorMessage = "[ StoreID ] 尚未輸入!";
        return false;
      }
      //
      try
      {
        _CLIENT = new DorviRix.Store.StoreSoapClient();
        return Sub_Login(_CLIENT.LoginByEmailWithSysIDX2(this.SystemID, this.StoreID, Email, Password,
          MyPage.Request.UserHostAddress, MyPage.Request.Browser.Type, MyPage.Server.MachineName, MyPage.Request.Url.Host, MyPage.Request.Url.Port, MyPage.Request.Url.OriginalString));
      }
      catch (Exception ex)
      {
        _ErrorMessage = ex.Message;
        return false;
      }
    }

    /// <summary>
    /// On success both cookies are written to the response and the result is whatever LoadLoginData
    /// reports, so a successful reply can still end as false if the data cookie cannot be read
    /// back; on failure the service message becomes ErrorMessage.
    /// </summary>
    private bool Sub_Login(DorviRix.Store.StoreResult Store)
    {
      VerifyData VerifyData;
      //
      VerifyData = new VerifyData();
      VerifyData.Result = Store.Result;
      VerifyData.Message = Store.ResultMessage;
      VerifyData.LoginKey = Store.Data.LogID;
      VerifyData.XML = Store.Data.XML;
      //
      if (VerifyData.Result)
      {
        SetCookie(_keyLoginID, VerifyData.LoginKey);
        SetCookie(_keyLoginData, ProtectLoginData(VerifyData.XML));
        //
        _IsLogin = true;
        _ErrorMessage = String.Empty;
        return LoadLoginData();
      }
      else
      {
        _IsLogin = false;
        _ErrorMessage = Store.ResultMessage;
        return false;
      }
    }

    /// <summary>
    /// Mirrors the base class's private helper, which this class cannot call; both use
    /// _keyLoginData as purpose so LoginData can read the cookie written here.
    /// </summary>
    private string ProtectLoginData(string Text)
    {
      if (String.IsNullOrEmpty(Text))
        return "";
      return HttpServerUtility.UrlTokenEncode(MachineKey.Protect(Encoding.UTF8.GetBytes(Text), _keyLoginData));
    }

    public int GetLicences()
    {
      return GetLicences(StoreID, SystemID);
    }

    /// <summary>
    /// Checks both IDs and asks the service; any failure, including the empty-ID checks, returns
    /// int.MinValue and sets ErrorMessage, which LoadLoginData treats as no licences.
    /// </summary>
    public int GetLicences(string StoreID, string SystemID)
    {
      try
      {
        if (String.IsNullOrEmpty(StoreID))
          throw new Exception("StoreID 是空值。");
        if (String.IsNullOrEmpty(SystemID))
          throw new Exception("SystemID 是空值。");
        //
        _CLIENT = new DorviRix.Store.StoreSoapClient();
        return _CLIENT.GetLicences(StoreID, SystemID);
      }
      catch (Exception ex)
      {
        _ErrorMessage = ex.Message;
        return int.MinValue;
      }
    }

    /// <summary>
    /// Keeps _Data in step with login state: when logged in but LogID is empty it reloads from the
    /// cookie, and when logged out it drops loaded data, so callers get an empty mbrStore rather
    /// than stale values.
    /// </summary>
    public DorviRix.Store.mbrStore Data
    {
      get
      {
        if (IsLogin)
        {
          if (String.IsNullOrEmpty(_Data.LogID))
          {
            LoadLoginData();
          }
        }
        else
        {
          if (!String.IsNullOrEmpty(_Data.LogID))
          {
            _Data = new DorviRix.Store.mbrStore();
          }
        }
        return _Data;
      }
    }

    /// <summary>
    /// Fills a fresh mbrStore from direct children of the XML root; missing elements keep the new
    /// object's defaults, and the dates and integers go through Convert, which throws on text it
    /// cannot parse.
    /// </summary>
    private void Load(string XmlString)
    {
      _Data = new DorviRix.Store.mbrStore();
      //
      XmlDocument xDoc = new XmlDocument();
      XmlNode node;
      //
      xDoc.LoadXml(XmlString);
      node = xDoc.DocumentElement.SelectSingleNode("BusinessID"); if (node != null) _Data.BusinessID = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Address"); if (node != null) _Data.Address = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Chairman"); if (node != null) _Data.Chairman = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("DisplayTitle"); if (node != null) _Data.DisplayTitle = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("EngAddress"); if (node != null) _Data.EngAddress = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("EngName"); if (node != null) _Data.EngName = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Fax"); if (node != null) _Data.Fax = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Fax1"); if (node != null) _Data.Fax1 = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Email"); if (node != null) _Data.Email = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("TEL"); if (node != null) _Data.TEL = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("TEL1"); if (node != null) _Data.TEL1 = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("TEL2"); if (node != null) _Data.TEL2 = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("LOGO"); if (node != null) _Data.LOGO = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("FullName"); if (node != null) _Data.FullName = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("Name"); if (node != null) _Data.Name = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("ShortName"); if (node != null) _Data.ShortName = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("ZipCode"); if (node != null) _Data.ZipCode = node.InnerText;
      //
      node = xDoc.DocumentElement.SelectSingleNode("LogID"); if (node != null) _Data.LogID = node.InnerText;          //帳號ID
      //
      node = xDoc.DocumentElement.SelectSingleNode("StoreAccount"); if (node != null) _Data.StoreAccount = node.InnerText;
      node = xDoc.DocumentElement.SelectSingleNode("StoreID"); if (node != null) _Data.StoreID = node.InnerText;      //帳號
      //
      node = xDoc.DocumentElement.SelectSingleNode("Applicant"); if (node != null) _Data.Applicant = node.InnerText;    //申請人
      node = xDoc.DocumentElement.SelectSingleNode("EndDate"); if (node != null) _Data.EndDate = Convert.ToDateTime(node.InnerText);           //使用日期 訖
      node = xDoc.DocumentElement.SelectSingleNode("StartDate"); if (node != null) _Data.StartDate = Convert.ToDateTime(node.InnerText);         //使用日期 起
      node = xDoc.DocumentElement.SelectSingleNode("RegisterSeqNo"); if (node != null) _Data.RegisterSeqNo = node.InnerText; //唯一註冊號碼
      //
      node = xDoc.DocumentElement.SelectSingleNode("StoreEmail"); if (node != null) _Data.StoreEmail = node.InnerText;    //店 EMAIL
      node = xDoc.DocumentElement.SelectSingleNode("StoreType"); if (node != null) _Data.StoreType = Convert.ToInt32(node.InnerText);       //註冊方式 0:免費會員 1:付費會員
      node = xDoc.DocumentElement.SelectSingleNode("StoreLevel"); if (node != null) _Data.StoreLevel = Convert.ToInt32(node.InnerText);      //會員等級 00:免驗證/99:最高權限
      node = xDoc.DocumentElement.SelectSingleNode("StoreStatus"); if (node != null) _Data.StoreStatus = Convert.ToInt32(node.InnerText);    //會員狀態 0:正常 1:異常
      //
      node = xDoc.DocumentElement.SelectSingleNode("ID"); if (node != null) _Data.ID = Convert.ToInt32(node.InnerText);
    }
  }
}
