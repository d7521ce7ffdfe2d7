// Stand-in for the client of the SSO "Store" web service (svcutil proxy DorviRix.Store.StoreSoapClient
// of 015_DorviRix, port type StoreSoap at http://tempuri.org/): the service is an outside server that
// is not in this repository and cannot be had here. Only the members that 015's ssoMember and 007's
// pages use. There is no SSO store behind it: every login and verification is refused with a
// message, and a store has no licences.
using System;

namespace DorviRix.Store
{
    /// <summary>Answer of the Store service to a login or verification.</summary>
    public class StoreResult
    {
        public bool Result;
        public string ResultMessage;
        public mbrStore Data = new mbrStore();
    }

    /// <summary>A store (member) account as the Store service returns it.</summary>
    public class mbrStore
    {
        public string LogID;
        public string XML;
        public int ID;
        public string BusinessID;
        public string Address;
        public string Chairman;
        public string DisplayTitle;
        public string EngAddress;
        public string EngName;
        public string Fax;
        public string Fax1;
        public string Email;
        public string TEL;
        public string TEL1;
        public string TEL2;
        public string LOGO;
        public string FullName;
        public string Name;
        public string ShortName;
        public string ZipCode;
        public string StoreAccount;
        public string StoreID;
        public string Applicant;
        public DateTime EndDate;
        public DateTime StartDate;
        public string RegisterSeqNo;
        public string StoreEmail;
        public int StoreType;
        public int StoreLevel;
        public int StoreStatus;
    }

    public class StoreSoapClient
    {
        private const string NoService = "SSO Store service is not available here.";

        public StoreResult Verify(string LoginKey, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL)
        {
            return Refused();
        }

        public StoreResult LoginWithSysID(string SystemID, string StoreID, string UserName, string Password, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL)
        {
            return Refused();
        }

        public StoreResult LoginByEmailWithSysID(string SystemID, string Email, string Password, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL)
        {
            return Refused();
        }

        public StoreResult LoginByEmailWithSysIDX2(string SystemID, string StoreID, string Email, string Password, string UserHostAddress, string BrowserType, string MachineName, string UrlHost, int UrlPort, string URL)
        {
            return Refused();
        }

        public int GetLicences(string StoreID, string SystemID)
        {
            return 0;
        }

        private static StoreResult Refused()
        {
            StoreResult r = new StoreResult();
            r.Result = false;
            r.ResultMessage = NoService;
            return r;
        }
    }
}
