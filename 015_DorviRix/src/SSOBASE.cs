/*
 * Base for a single-sign-on client in ASP.NET. Every constructor stores the optional store and
 * system IDs, lets the subclass fill in cookie names and config keys through InitializeConstant,
 * then runs Verify against the current request. Verify either restores the session from the
 * protected login-data cookie or, when the query string carries a jky ticket, has the subclass's
 * RemoteVerify check it, writes the two cookies and redirects to the same URL without jky. Login,
 * logout and error navigation build redirect URLs from appSettings keys named by the subclass, and
 * Security supplies the DES hex text used for the jgo return address.
 */
using System;
using System.Text;
using System.Web;
using System.Web.Security;
using System.Configuration;
using System.Security.Cryptography;
using System.IO;

namespace DorviRix
{
  public abstract class SSOBASE
  {
    /// <summary>
    /// Captured once when the object is built, so an instance belongs to the request it was created
    /// in; every cookie, query string and redirect below goes through this context.
    /// </summary>
    protected System.Web.HttpContext MyPage = HttpContext.Current;
    protected string _ErrorMessage = String.Empty;

    protected bool _IsLogin = false;
    protected bool _IsAdmin = false;
    /// <summary>
    /// These names are filled by the subclass's InitializeConstant, which every constructor calls
    /// before Verify, so Verify and the URL properties already see them.
    /// </summary>
    protected string _keyLoginID = String.Empty; // SSOString.
    protected string _keyLoginData = String.Empty; // SSOData.
    protected string _cfgSystemID = String.Empty; // System ID.
    protected string _cfgLoginPage = String.Empty; // SSO/MyLoginPage.
    protected string _cfgLogoutPage = String.Empty; // SSO/MyLogoutPage.
    protected string _cfgErrorPage = String.Empty; // SSO/ErrorPage.
    /// <summary>
    /// Defaults to the SystemID appSetting; the two-argument constructor and the setter replace it.
    /// </summary>
    private string _SystemID = ConfigurationManager.AppSettings["SystemID"];
    private string _StoreID = String.Empty;
    
    protected abstract void InitializeConstant();
    protected abstract bool LoadLoginData();
    protected abstract VerifyData RemoteVerify(string LoginKey);

    /// <summary>
    /// C# runs field initializers before this body, and the subclass's InitializeConstant and
    /// LoadLoginData overrides run here before the subclass constructor body, so those overrides
    /// must not rely on anything that body sets.
    /// </summary>
    public SSOBASE()
    {
      InitializeConstant();
      Verify();
    }

    public SSOBASE(string StoreID)
    {
      _StoreID = StoreID;
      InitializeConstant();
      Verify();
    }

    /// <summary>
    /// The IDs are set before InitializeConstant and Verify so that LoadLoginData and the login
    /// URLs already use the given store and system.
    /// </summary>
    public SSOBASE(string StoreID, string SystemID)
    {
      _StoreID = StoreID;
      _SystemID = SystemID;
      InitializeConstant();
      Verify();
    }

    public string ErrorMessage
    {
      get
      {
        return _ErrorMessage;
      }
    }

    /// <summary>
    /// Joins the parameters with '?' or '&amp;' depending on whether the configured page already
    /// has a query: ErrorPage 'err.aspx', code SSO_1002 and path /shop/a.aspx give
    /// 'err.aspx?code=SSO_1002&amp;title=/shop/a.aspx&amp;msg=' plus the URL-encoded message. Only
    /// the message is encoded, and the redirect ends the response.
    /// </summary>
    public void GotoErrorPage(string Code, string Message)
    {
      string destURL = String.Empty;
      //
      if (ErrorPage.IndexOf('?') < 0)
      {
        destURL = String.Format("{0}?code={1}&title={2}&msg={3}", ErrorPage, Code, MyPage.Request.Url.LocalPath, MyPage.Server.UrlEncode(Message));
      }
      else
      {
        destURL = String.Format("{0}&code={1}&title={2}&msg={3}", ErrorPage, Code, MyPage.Request.Url.LocalPath, MyPage.Server.UrlEncode(Message));
      }
      //
      MyPage.Response.Redirect(destURL, true);
    }

    public bool IsLogin
    {
      get
      {
        return _IsLogin;
      }
    }

    /// <summary>
    /// True only when logged in, a StoreID is set and LoadLoginData granted admin; clearing StoreID
    /// later turns it off without touching _IsAdmin.
    /// </summary>
    public bool IsAdmin  // Constant Value of Administrator's Identity.
    {
      get
      {
        if (!_IsLogin)
          return false;
        if (String.IsNullOrEmpty(_StoreID))
          return false;
        return _IsAdmin;
      }
    }

    public void Login()
    {
      // Mono's Response.End does not always abort the request: an error page already chosen (GotoErrorPage) stays
      if (MyPage.Response.IsRequestBeingRedirected) return;
      MyPage.Response.Redirect(LoginPage, false);
      return;
    }

    /// <summary>
    /// Expires both SSO cookies in the response, then redirects without ending the response, so
    /// code after the call still runs.
    /// </summary>
    public void Logout()
    {
      //
      DelCookie(_keyLoginID);
      DelCookie(_keyLoginData);
      //
      MyPage.Response.Redirect(LogoutPage, false);
      return;
    }

    /// <summary>
    /// Reverses ProtectLoginData: the cookie text is URL-token decoded, then MachineKey.Unprotect
    /// checks and decrypts it under the purpose _keyLoginData, so data protected under another
    /// purpose fails. A missing cookie, a null decode or either caught exception all give an empty
    /// string, which LoadLoginData treats as logged out.
    /// </summary>
    public string LoginData
    {
      get
      {
        string LDC = GetCookie(_keyLoginData);
        //
        if (String.IsNullOrEmpty(LDC))
        {
          return String.Empty;
        }
        else
        {
          try
          {
            byte[] protectedData = HttpServerUtility.UrlTokenDecode(LDC);
            if (protectedData == null)
              return String.Empty;
            return Encoding.UTF8.GetString(MachineKey.Unprotect(protectedData, _keyLoginData));
          }
          catch (CryptographicException)
          {
            return String.Empty;
          }
          catch (FormatException)
          {
            return String.Empty;
          }
        }
      }
    }

    /// <summary>
    /// Encoding half of the pair read by LoginData; the purpose string must stay equal to the one
    /// used there or every stored cookie stops decoding.
    /// </summary>
    private string ProtectLoginData(string Text)
    {
      if (String.IsNullOrEmpty(Text))
        return "";
      return HttpServerUtility.UrlTokenEncode(MachineKey.Protect(Encoding.UTF8.GetBytes(Text), _keyLoginData));
    }

    /// <summary>
    /// Dispatches on the jky query value: absent restores the session from cookies, 'logout' clears
    /// the cookies, 'stop' leaves _IsLogin false without reading cookies, and any other value is a
    /// ticket for RemoteVerify.
    /// </summary>
    protected void Verify()
    {
      VerifyData vd;
      string jkey, fw, bw, eMsg;
      //
      try
      {
        vd = new VerifyData();
        jkey = MyPage.Request.QueryString["jky"];
        if (String.IsNullOrEmpty(jkey))
        {    // No Verity required.
          _IsLogin = LoadLoginData();
          return;
        }
        //
        if (jkey == "logout")
        {    // Logout.
          // The redirect to OriginalURL drops jky from the query, so the reloaded page takes the
          // cookie path instead of logging out again.
          _IsLogin = false;
          DelCookie(_keyLoginID);
          DelCookie(_keyLoginData);
          //
          MyPage.Response.Redirect(OriginalURL, true);
        }
        else if (jkey == "stop")
        {
          return;
        }
        else
        {    // Run Verity.
          // On success the returned LoginKey and XML become the two cookies, and the redirect to
          // OriginalURL again strips jky so the ticket is not verified a second time on reload.
          vd = RemoteVerify(jkey);
          if (vd.Result)
          {
            jkey = vd.LoginKey;
            if (String.IsNullOrEmpty(jkey))
            {
              _IsLogin = false;
              GotoErrorPage("SSO_1001", "憑證錯誤");
              return;
            }
            //
            _IsLogin = true;
            SetCookie(_keyLoginID, jkey);
            SetCookie(_keyLoginData, ProtectLoginData(vd.XML));
            //
            MyPage.Response.Redirect(OriginalURL, true);
          }
          else
          {
            if (vd.Message.StartsWith("ReLogin: "))
            {
              fw = ForwareURL.Replace("?", "*").Replace("&", "**");
              bw = BackwareURL.Replace("?", "*").Replace("&", "**");
              eMsg = String.Format("{0}&fw={1}&bw={2}", vd.Message, fw, bw);
              GotoErrorPage("ReLogin", eMsg);
            }
            else
            {
              _IsLogin = false;
              GotoErrorPage("SSO_1002", vd.Message);
            }
            return;
          }
        }
      }
      catch (Exception ex)
      {
        eMsg = ex.Message;
        // Redirect with endResponse true ends the request by throwing ThreadAbortException, so
        // that exception follows every finished redirect above and is let pass; any other
        // exception goes to the SSO_1003 error page.
        if (!(ex is System.Threading.ThreadAbortException))
        {
          GotoErrorPage("SSO_1003", ex.Message);
          MyPage.Response.Write("Exception: " + ex.Message + "<br/>");
        }
      }
    }

    /// <summary>
    /// Throws instead of returning empty, so LoginPage, ForwareURL and the subclass's service calls
    /// raise an exception when no SystemID is configured or passed in.
    /// </summary>
    public string SystemID
    {
      get
      {
        if (String.IsNullOrEmpty(_SystemID))
        {
          throw new Exception("尚未設定 SystemID");
        }
        return _SystemID;
      }
      set
      {
        _SystemID = value;
      }
    }

    public string StoreID
    {
      get
      {
        return _StoreID;
      }
      set
      {
        _StoreID = value;
      }
    }

    /// <summary>
    /// Builds the login address from the appSetting named by _cfgLoginPage: sys is always added,
    /// storeid only when set, and jgo carries the current full URL as Security hex text.
    /// </summary>
    public string LoginPage
    {
      get
      {
        string destURL = ConfigurationManager.AppSettings[_cfgLoginPage];
        //
        if (String.IsNullOrEmpty(destURL))
          throw new Exception("尚未設定 LoginPage");
        destURL += (destURL.IndexOf("?") < 0 ? "?sys=" : "&sys=") + this.SystemID;
        if (!String.IsNullOrEmpty(_StoreID))
          destURL += "&storeid=" + _StoreID;
        destURL += "&jgo=" + DorviRix.SSOBASE.Security.EncryptText(MyPage.Request.Url.OriginalString);
        return destURL;
      }
    }

    /// <summary>
    /// Same address as LoginPage except that jgo encodes the current URL cut at the first
    /// '&amp;jky='; a jky given as the first parameter ('?jky=') is not cut.
    /// </summary>
    public string ForwareURL
    {
      get
      {
        string destURL = MyPage.Request.Url.OriginalString;
        //
        int jky = destURL.IndexOf("&jky=");
        if (jky > 0)
          destURL = destURL.Substring(0, jky);
        //
        string loginURL = ConfigurationManager.AppSettings[_cfgLoginPage];
        //
        if (String.IsNullOrEmpty(loginURL))
          throw new Exception("尚未設定 LoginPage");
        loginURL += (loginURL.IndexOf("?") < 0 ? "?sys=" : "&sys=") + this.SystemID;
        if (!String.IsNullOrEmpty(_StoreID))
          loginURL += "&storeid=" + _StoreID;
        loginURL += "&jgo=" + DorviRix.SSOBASE.Security.EncryptText(destURL);
        return loginURL;
      }
    }

    /// <summary>
    /// The current URL with the same '&amp;jky=' cut, so parameters after jky go too:
    /// '/p?a=1&amp;jky=T&amp;b=2' gives '/p?a=1'.
    /// </summary>
    public string BackwareURL
    {
      get
      {
        string destURL = MyPage.Request.Url.OriginalString;
        //
        int jky = destURL.IndexOf("&jky=");
        if (jky > 0)
          destURL = destURL.Substring(0, jky);
        return destURL;
      }
    }

    /// <summary>
    /// Without a logout appSetting it falls back to LoginPage, which always has a query because of
    /// sys, so the result ends in '&amp;logout=1'; a configured page instead gets only jgo with the
    /// current URL.
    /// </summary>
    public string LogoutPage
    {
      get
      {
        string destURL = ConfigurationManager.AppSettings[_cfgLogoutPage];
        //
        if (String.IsNullOrEmpty(destURL))
        {
          destURL = LoginPage + (LoginPage.IndexOf("?") < 0 ? "?" : "&") + "logout=1";
        }
        else
        {
          destURL += (destURL.IndexOf("?") < 0 ? "?jgo=" : "&jgo=") + DorviRix.SSOBASE.Security.EncryptText(MyPage.Request.Url.OriginalString);
        }
        return destURL;
      }
    }

    public string ErrorPage
    {
      get
      {
        string destURL = ConfigurationManager.AppSettings[_cfgErrorPage];
        //
        if (String.IsNullOrEmpty(destURL))
        {
          throw new Exception("尚未設定 ErrorPage");
        }
        return destURL;
      }
    }
    
    public string OriginalURL
    {
      get
      {
        string destURL = String.Empty;
        for (int i = 0; i < MyPage.Request.QueryString.Count; i++)
        {
          string queryKey = MyPage.Request.QueryString.GetKey(i);
          //
          if (queryKey == "jky")
          {
            continue;
          }
          if (String.IsNullOrEmpty(destURL))
          {
            destURL = String.Format("?{0}={1}", queryKey, MyPage.Server.UrlEncode(MyPage.Request.QueryString[queryKey]));
          }
          else
          {
            destURL += String.Format("&{0}={1}", queryKey, MyPage.Server.UrlEncode(MyPage.Request.QueryString[queryKey]));
          }
        }
        return String.Format("{0}://{1}{2}{3}{4}",
          MyPage.Request.Url.Scheme,
          MyPage.Request.Url.Host,
          MyPage.Request.Url.Port == 80 ? "" : ":" + MyPage.Request.Url.Port,
          String.Join("", MyPage.Request.Url.Segments),
          destURL);
      }
    }

    /// <summary>
    /// A same-named cookie queued in the response is removed only when the request also sent it,
    /// then a fresh one is added. SSO/CookieExpires is added as minutes, so 30 gives a 30-minute
    /// cookie; a missing, zero or negative value leaves a session cookie, and non-numeric text
    /// throws.
    /// </summary>
    public void SetCookie(string Name, string Value)  //在Cookie裡面新增、更新資料
    {
      HttpCookie cookie = MyPage.Request.Cookies.Get(Name);
      //cookie的存活
      if (cookie != null)
        MyPage.Response.Cookies.Remove(Name);    //every time refresh
      cookie = new HttpCookie(Name, Value);     //new Cookie
      double days = Convert.ToDouble(ConfigurationManager.AppSettings["SSO/CookieExpires"]);
      if (days > 0)
      {
        cookie.Expires = System.DateTime.Now.AddMinutes(days);   //Cookie存活時間
      }
      MyPage.Response.Cookies.Add(cookie);
    }

    /// <summary>
    /// Returns null, not empty, when the request has no such cookie.
    /// </summary>
    public string GetCookie(string Name)   //取得一個Cookie的值
    {
      HttpCookie cookie = MyPage.Request.Cookies.Get(Name);
      //
      if (cookie != null)
      {
        return cookie.Value;
      }
      else return null;
    }

    /// <summary>
    /// Sends an empty value dated one day back, which makes the browser delete the cookie; this is
    /// sent whether or not the request had it.
    /// </summary>
    public void DelCookie(string Name)    //刪除Cookie
    {
      HttpCookie cookie = MyPage.Request.Cookies.Get(Name);
      //
      if (cookie != null)
        MyPage.Response.Cookies.Remove(Name);
      cookie = new HttpCookie(Name, "");
      cookie.Expires = System.DateTime.Now.AddDays(-1);
      MyPage.Response.Cookies.Add(cookie);
    }

    /// <summary>
    /// DES helper whose text form is uppercase hex; key and IV are the ASCII bytes of two
    /// 8-character strings, matching DES's 8-byte key and block size.
    /// </summary>
    public class Security
    {
      private const string k1 = "PH_KEY01";
      private const string k2 = "PH_IV_02";
      private string _Key1, _Key2;

      public string Key1
      {
        set
        {
          // Any value that is not exactly 8 characters falls back to the built-in constant; a null
          // value throws on Length.
          _Key1 = value.Length == 8 ? value : k1;
        }
      }

      public string Key2
      {
        set
        {
          _Key2 = value.Length == 8 ? value : k2;
        }
      }

      public Security()
      {
        _Key1 = k1;
        _Key2 = k2;
        return;
      }

      public Security(String Key1, String Key2)
      {
        this.Key1 = Key1;
        this.Key2 = Key2;
        return;
      }

      public string Encrypt(string value)
      {
        return Encrypt(value, _Key1, _Key2);
      }

      public string Decrypt(string value)
      {
        return Decrypt(value, _Key1, _Key2);
      }

      /// <summary>
      /// Text goes through Encoding.Default, then DES in the provider's default CBC mode with PKCS7
      /// padding, and each output byte becomes two hex digits: a 5-character ASCII text pads to one
      /// 8-byte block and comes back as 16 hex characters, while 8 characters gain a full padding
      /// block and give 32.
      /// </summary>
      private string Encrypt(string Text, string Key1, string Key2)
      {
        StringBuilder ret = new StringBuilder();
        using (DESCryptoServiceProvider des = new DESCryptoServiceProvider())
        {
          //
          byte[] szText = System.Text.Encoding.Default.GetBytes(Text);
          //
          des.Key = System.Text.Encoding.ASCII.GetBytes(Key1);
          des.IV = System.Text.Encoding.ASCII.GetBytes(Key2);
          using (MemoryStream ms = new MemoryStream())
          {
            using (CryptoStream cs = new CryptoStream(ms, des.CreateEncryptor(), CryptoStreamMode.Write))
            {
              cs.Write(szText, 0, szText.Length);
              //
              cs.FlushFinalBlock();
            }
            //
            foreach (byte b in ms.ToArray())
            {
              ret.AppendFormat("{0:X2}", b);
            }
          }
        }
        return ret.ToString();
      }

      private string Decrypt(string Text, string Key1, string Key2)  //解密
      {
        using (DESCryptoServiceProvider des = new DESCryptoServiceProvider())
        {
          // Reads the hex two digits at a time; an odd last digit is ignored, and a non-hex pair
          // throws FormatException, which is not caught here.
          byte[] inputByteArray = new byte[Text.Length / 2];
          for (int x = 0; x < Text.Length / 2; x++)
          {
            int i = (Convert.ToInt32(Text.Substring(x * 2, 2), 16));
            inputByteArray[x] = (byte)i;
          }
          des.Key = System.Text.Encoding.ASCII.GetBytes(Key1);
          des.IV = System.Text.Encoding.ASCII.GetBytes(Key2);
          using (MemoryStream ms = new MemoryStream())
          {
            using (CryptoStream cs = new CryptoStream(ms, des.CreateDecryptor(), CryptoStreamMode.Write))
            {
              try
              {
                cs.Write(inputByteArray, 0, inputByteArray.Length);
                cs.FlushFinalBlock();
                return System.Text.Encoding.Default.GetString(ms.ToArray());
              }
              catch (CryptographicException)
              {
                // A wrong key, IV or padding surfaces as CryptographicException on the final block
                // and is returned as the text 'N/A' instead of being thrown.
                return "N/A";
              }
            }
          }
        }
      }

      /// <summary>
      /// True when decrypting Source with this instance's keys gives exactly Target; a Source that
      /// fails to decrypt compares as 'N/A'.
      /// </summary>
      public bool Validate(string Source, string Target)  //加密後驗證
      {
        if (Decrypt(Source, _Key1, _Key2) == Target.ToString())
          return true;
        else
          return false;
      }

      /// <summary>
      /// Static shortcuts using the default keys; null or empty input returns empty without
      /// touching DES.
      /// </summary>
      public static string DecryptText(String Text)
      {
        if (String.IsNullOrEmpty(Text))
          return "";
        Security _security = new Security();
        //
        return _security.Decrypt(Text);
      }

      public static string EncryptText(String Text)
      {
        if (String.IsNullOrEmpty(Text))
          return "";
        Security _security = new Security();
        //
        return _security.Encrypt(Text);
      }
    }
  }
}
