// Stand-in for QlmLicenseLib, the commercial licence client of Quick License Manager, and for the
// licence server and product keys behind it, which this machine has none of.
// It ALWAYS refuses: a licence file read through it is never valid, and every server call
// (GetLicenseInfo, ActivateLicense, ReleaseLicense, GetLicenseFile) reports an error.
// It holds no key and has no setting that makes it accept. Only the members CssLicensing calls.
using System;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace QlmLicenseLib
{
    // Values are passed as numbers by the caller (CType(n, ...)).
    public enum ELicenseEngineLibrary { }
    public enum EStoreKeysTo { ERegistry = 1 }
    public enum EStoreKeysOptions { PerUserAndMachine = 3 }
    public enum ELicenseBinding { QlmUniqueSystemIdentifier1 = 9 }

    public class LicenseInfo
    {
        public int ServerErrorCode { get; set; }
        public string ErrorMessage { get; set; } = "";
        public string ComputerKey { get; set; } = "";
        public string ActivationKey { get; set; } = "";
        public string RegisteredComputerID { get; set; } = "";
        public DateTime ExpiryDate { get; set; }
        public int MajorVersion { get; set; }
        public int MinorVersion { get; set; }
        public int ProductID { get; set; }
    }

    public class QlmProductProperty
    {
        public string Name { get; set; }
        public string Type { get; set; }
        public string PropValue { get; set; }
        public DateTime ExpiryDate { get; set; }
        public DateTime LastValueUpdate { get; set; }
    }

    public class QlmProductProperties
    {
        public QlmProductProperty[] GetProperties() { return new QlmProductProperty[0]; }
    }

    public class QlmLicense
    {
        // Error code and text of every refusal.
        public const int Refused = 1;
        const string NoServer = "No licence server: the licensing stand-in refuses every request.";
        const string NoKeys = "The licensing stand-in holds no product keys: the licence cannot be verified.";

        public string DefaultWebServiceUrl { get; set; }
        public ELicenseEngineLibrary LicenseEngineLibrary { get; set; }
        public string CommunicationEncryptionKey { get; set; }
        public EStoreKeysTo StoreKeysLocation { get; set; }
        public EStoreKeysOptions StoreKeysOptions { get; set; }
        public bool ValidateOnServer { get; set; }
        public bool PublishAnalytics { get; set; }
        public bool EvaluationPerUser { get; set; }
        public bool EnableMultibyte { get; set; }
        public bool ExpiryDateRoundHoursUp { get; set; }
        public bool EnableSoapExtension { get; set; }
        public bool EnableClientLanguageDetection { get; set; }
        public string PublicKey { get; set; }
        public string RsaPublicKey { get; set; }

        // Identifies this machine (from its name); the binding only selects the kind of ID.
        public string GetComputerID(ELicenseBinding binding)
        {
            return Hash(Environment.MachineName).Substring(0, 16);
        }

        // Reads the activation key from the file and refuses it: no computer key.
        public LicenseInfo ReadLicenseXml(string licenseXml, string computerID, ref string dataSet)
        {
            var doc = new XmlDocument();
            doc.LoadXml(licenseXml);
            dataSet = NoKeys;
            return new LicenseInfo { ActivationKey = doc.SelectSingleNode("/QuickLicenseManager/activationKey")?.InnerText ?? "", ErrorMessage = NoKeys };
        }

        // Takes the text of a refusal as the result and as the licence info's error.
        public void ParseResults(string dataSet, ref LicenseInfo licenseInfo, ref string message)
        {
            if (licenseInfo == null) licenseInfo = new LicenseInfo();
            message = dataSet ?? "";
            if (message.Length > 0)
            {
                licenseInfo.ServerErrorCode = Refused;
                licenseInfo.ErrorMessage = message;
            }
        }

        public QlmProductProperties ParseProductProperties(string licenseXml, ref string dataSet)
        {
            dataSet = NoKeys;
            return new QlmProductProperties();
        }

        // Code the server would check on release; made from key and computer, it unlocks nothing.
        public string CreateDeactivationCode(string activationKey, string computerID, ELicenseBinding binding)
        {
            return Hash(activationKey + "|" + computerID + "|" + (int)binding).Substring(0, 20);
        }

        public void DefineProduct(int productID, string productName, int majorVersion, int minorVersion, string encryptionKey, string guid)
        {
        }

        public LicenseInfo GetLicenseInfo(string webServiceUrl, string activationKey, bool getComputerKey, ref string dataSet, ref string response)
        {
            response = NoServer;
            return null;
        }

        public void ReleaseLicense(string webServiceUrl, string activationKey, string computerID, ref string response)
        {
            response = NoServer;
        }

        public void ActivateLicense(string webServiceUrl, string activationKey, string computerID, string computerName, string qlmVersion, string userData, ref string response)
        {
            response = NoServer;
        }

        public bool GetLicenseFile(string webServiceUrl, string activationKey, string computerKey, string computerID, ref string response)
        {
            response = NoServer;
            return false;
        }

        static string Hash(string text)
        {
            using (var sha = SHA256.Create())
                return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "");
        }
    }
}
