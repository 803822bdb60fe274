// Missing core of 003, written from its callers: the licence properties of EnterpriseDT.Util.License.
// The licence check stays in force: a key is accepted only when it decodes, for its owner, to a
// product and an expiry date. The key format and its constants (the maker's LicenseRules/LicenseSpec)
// are not part of this build and are not made here, so no key decodes: every licence reads as
// expired and CheckLicense refuses it. No key is made for it and nothing passes it.
using System;
using System.IO;
using System.Xml;
using Microsoft.Win32;

namespace EnterpriseDT.Util.License
{
    /// <summary>The products a licence can be issued for.</summary>
    public enum NorremexProduct
    {
        MelbeTra = 0,
        ZalvoTroExpress = 1,
        ZalvoTroCompact = 2
    }

    /// <summary>The edition a licence unlocks.</summary>
    public enum ProductID
    {
        UNKNOWN = 0,
        ENTERPRISE = 1,
        EXPRESS = 2
    }

    /// <summary>Thrown when a licence is missing, invalid, expired or for another product.</summary>
    public class NORREMEXLicenseException : Exception
    {
        public NORREMEXLicenseException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// A licence owner and key, with what the key says about the product and its expiry.
    /// </summary>
    public class LicenseProperties
    {
        private readonly string owner;
        private readonly string key;
        private readonly bool decoded;
        private readonly DateTime expiryDate = DateTime.MinValue;
        private readonly ProductID productId = ProductID.UNKNOWN;
        private readonly bool trial = true;

        public LicenseProperties(string owner, string key)
        {
            this.owner = owner;
            this.key = key;
            // The key is decoded against the owner's name by the maker's key format, which this
            // build does not hold: decoded stays false and the fields keep their "no licence" values.
            decoded = false;
        }

        public string LicenseOwner { get { return owner; } }

        public string LicenseKey { get { return key; } }

        /// <summary>The expiry date the key holds; DateTime.MinValue when the key does not decode.</summary>
        public DateTime ExpiryDate { get { return expiryDate; } }

        public ProductID ProductId { get { return productId; } }

        public bool IsTrial()
        {
            return trial;
        }

        /// <summary>
        /// Throws NORREMEXLicenseException unless the licence is valid, unexpired and for one of
        /// the given products.
        /// </summary>
        public void CheckLicense(string component, NorremexProduct[] products)
        {
            if (owner == null || owner.Length == 0 || key == null || key.Length == 0)
            {
                throw new NORREMEXLicenseException("No license owner or key supplied for " + component);
            }
            if (!decoded)
            {
                throw new NORREMEXLicenseException("Invalid license key for " + component + " (owner '" + owner + "')");
            }
            if (expiryDate.CompareTo(DateTime.Now) < 0)
            {
                throw new NORREMEXLicenseException("The license for " + component + " has expired");
            }
            if (products == null || products.Length == 0)
            {
                throw new NORREMEXLicenseException("The license is not valid for " + component);
            }
        }

        /// <summary>Stores the owner and key under HKEY_CURRENT_USER\keyPath.</summary>
        public static void WriteLicenseDetailsToRegistry(string keyPath, string owner, string key)
        {
            using (RegistryKey k = Registry.CurrentUser.CreateSubKey(keyPath))
            {
                k.SetValue("LicenseOwner", owner);
                k.SetValue("LicenseKey", key);
            }
        }

        /// <summary>Stores the owner and key as appSettings of the given .config file.</summary>
        public static void WriteLicenseDetailsToConfig(string fileName, string owner, string key)
        {
            XmlDocument doc = new XmlDocument();
            if (File.Exists(fileName))
                doc.Load(fileName);
            else
                doc.AppendChild(doc.CreateElement("configuration"));
            XmlElement settings = (XmlElement)doc.DocumentElement.SelectSingleNode("appSettings");
            if (settings == null)
            {
                settings = doc.CreateElement("appSettings");
                doc.DocumentElement.AppendChild(settings);
            }
            SetSetting(doc, settings, "LicenseOwner", owner);
            SetSetting(doc, settings, "LicenseKey", key);
            doc.Save(fileName);
        }

        private static void SetSetting(XmlDocument doc, XmlElement settings, string name, string value)
        {
            XmlElement add = (XmlElement)settings.SelectSingleNode("add[@key='" + name + "']");
            if (add == null)
            {
                add = doc.CreateElement("add");
                add.SetAttribute("key", name);
                settings.AppendChild(add);
            }
            add.SetAttribute("value", value);
        }
    }
}
