// Stand-in for the commercial licensing library's authenticated licence provider (not served). It
// holds no key and accepts none: no licence key or licence file validates. Only the members the
// suite calls; the computer and application data are overridable as in the suite's subclasses.
using System;
using System.ComponentModel;
using System.IO;

namespace GaldeLio.Licensing6
{
    /// <summary>An authenticated licence. This stand-in never validates one, so none is made.</summary>
    public class AuthenticatedLicense : License
    {
        private readonly string _key;

        internal AuthenticatedLicense(string key)
        {
            _key = key;
        }

        public override string LicenseKey => _key;

        public override void Dispose()
        {
        }
    }

    public class AuthenticatedLicenseProvider : LicenseProvider
    {
        private readonly string _licenseFile;

        public AuthenticatedLicenseProvider(string xmlParameters, string licenseFile)
        {
            Parameters = new EncryptedLicenseParameters(xmlParameters);
            _licenseFile = licenseFile;
        }

        public EncryptedLicenseParameters Parameters { get; }

        /// <summary>The identity a licence is bound to: this computer's name.</summary>
        public virtual string GetComputerID()
        {
            return Environment.MachineName;
        }

        /// <summary>Application data bound into a licence; none by default.</summary>
        public virtual string GetApplicationData()
        {
            return null;
        }

        /// <summary>Returns the licence for a valid key, else null. Without the product's key no key is valid.</summary>
        public virtual AuthenticatedLicense ValidateLicenseKey(string key)
        {
            return null;
        }

        /// <summary>Removes the licence file.</summary>
        public virtual void UninstallLicense()
        {
            if (File.Exists(_licenseFile)) File.Delete(_licenseFile);
        }

        public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
        {
            if (!File.Exists(_licenseFile)) return null;
            return ValidateLicenseKey(File.ReadAllText(_licenseFile).Trim());
        }
    }
}
