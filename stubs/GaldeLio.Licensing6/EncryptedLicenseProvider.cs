// Stand-in for the commercial licensing library's encrypted licence provider (not served). It holds
// no key and accepts none: every licence key fails validation and no licence file validates, so
// System.ComponentModel.LicenseManager finds no licence. Only the members the suite calls.
using System;
using System.ComponentModel;
using System.IO;

namespace GaldeLio.Licensing6
{
    /// <summary>The product parameters a provider is made with. The programs pass them encoded;
    /// this stand-in takes them as given and neither decodes nor parses them, so it reads no product
    /// name from them (callers then show the name they pass themselves).</summary>
    public class EncryptedLicenseParameters
    {
        public string ProductName => "";

        internal EncryptedLicenseParameters(string xmlParameters)
        {
            if (string.IsNullOrWhiteSpace(xmlParameters)) throw new ArgumentException("Licence parameters are required.", nameof(xmlParameters));
        }
    }

    /// <summary>A licence key accepted by a provider. This stand-in never accepts one, so none is made.</summary>
    public class EncryptedLicense : License
    {
        private readonly string _key;

        internal EncryptedLicense(string key)
        {
            _key = key;
        }

        public override string LicenseKey => _key;

        public override void Dispose()
        {
        }
    }

    public class EncryptedLicenseProvider : LicenseProvider
    {
        private readonly string _licenseFile;

        public EncryptedLicenseProvider(string xmlParameters, string licenseFile)
        {
            Parameters = new EncryptedLicenseParameters(xmlParameters);
            _licenseFile = licenseFile;
        }

        public EncryptedLicenseParameters Parameters { get; }

        /// <summary>Returns the licence for a valid key, else null. Without the product's key no key is valid.</summary>
        public virtual EncryptedLicense ValidateLicenseKey(string key)
        {
            return null;
        }

        /// <summary>Saves the licence's key to the licence file.</summary>
        public virtual void InstallLicense(EncryptedLicense license)
        {
            if (license == null) throw new ArgumentNullException(nameof(license));
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_licenseFile)));
            File.WriteAllText(_licenseFile, license.LicenseKey);
        }

        /// <summary>Removes the licence file.</summary>
        public virtual void UninstallLicense()
        {
            if (File.Exists(_licenseFile)) File.Delete(_licenseFile);
        }

        /// <summary>Reads the installed key and validates it; so no installed licence is ever returned.</summary>
        public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
        {
            if (!File.Exists(_licenseFile)) return null;
            return ValidateLicenseKey(File.ReadAllText(_licenseFile).Trim());
        }
    }
}
