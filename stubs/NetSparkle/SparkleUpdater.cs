// Stands in for NetSparkle (NetSparkleUpdater.SparkleUpdater and its WPF UI), the automatic updater,
// which the package registry does not serve. Its update service (an app cast on a web server) can't
// be reached here, so the updater keeps what the programs set on it and finds no update: it never
// raises PreparingToExit or CloseApplicationAsync, as those follow an installed update.
using System;
using System.ComponentModel;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using NetSparkleUpdater.Configurations;
using NetSparkleUpdater.Interfaces;

namespace NetSparkleUpdater.Enums
{
    public enum SecurityMode
    {
        Strict,
        Unsafe,
        UseIfPossible,
        OnlyVerifySoftwareDownloads
    }
}

namespace NetSparkleUpdater.Interfaces
{
    public interface ISignatureVerifier
    {
        Enums.SecurityMode SecurityMode { get; set; }
    }

    public interface IUIFactory
    {
    }

    public interface IAssemblyAccessor
    {
        string AssemblyVersion { get; }
        string AssemblyProduct { get; }
    }
}

namespace NetSparkleUpdater.SignatureVerifiers
{
    /// <summary>Checks downloads against the DSA public key given, or read from the key file.</summary>
    public class DSAChecker : ISignatureVerifier
    {
        public DSAChecker(Enums.SecurityMode mode, string publicKey = null, string publicKeyFile = "NetSparkle_DSA.pub")
        {
            SecurityMode = mode;
            PublicKey = publicKey;
            PublicKeyFile = publicKeyFile;
        }

        public Enums.SecurityMode SecurityMode { get; set; }
        public string PublicKey { get; }
        public string PublicKeyFile { get; }
    }
}

namespace NetSparkleUpdater.AssemblyAccessors
{
    /// <summary>Reads the version and product of an assembly (the entry assembly when no path is given).</summary>
    public class AssemblyReflectionAccessor : IAssemblyAccessor
    {
        private readonly System.Reflection.AssemblyName _name;

        public AssemblyReflectionAccessor(string assemblyName)
        {
            var assembly = string.IsNullOrEmpty(assemblyName)
                ? System.Reflection.Assembly.GetEntryAssembly()
                : System.Reflection.Assembly.LoadFrom(assemblyName);
            _name = assembly?.GetName();
            AssemblyProduct = _name?.Name ?? "";
        }

        public string AssemblyVersion => _name?.Version?.ToString() ?? "";
        public string AssemblyProduct { get; }
    }
}

namespace NetSparkleUpdater.Configurations
{
    /// <summary>Where the updater keeps its state (last check, skipped version).</summary>
    public abstract class Configuration
    {
        protected Configuration(IAssemblyAccessor accessor)
        {
            AssemblyAccessor = accessor;
        }

        public IAssemblyAccessor AssemblyAccessor { get; }
        public DateTime LastCheckTime { get; set; }
        public string LastVersionSkipped { get; set; }
    }

    /// <summary>Keeps the updater's state under the registry key BuildRegistryPath names.</summary>
    public class RegistryConfiguration : Configuration
    {
        public RegistryConfiguration(IAssemblyAccessor accessor) : base(accessor)
        {
        }

        public virtual string BuildRegistryPath()
        {
            return @"Software\" + AssemblyAccessor?.AssemblyProduct + @"\AutoUpdate";
        }
    }
}

namespace NetSparkleUpdater.UI.WPF
{
    public class UIFactory : IUIFactory
    {
        public UIFactory(ImageSource applicationIcon)
        {
            ApplicationIcon = applicationIcon;
        }

        public ImageSource ApplicationIcon { get; }

        /// <summary>Called with each updater window once it is set up.</summary>
        public Action<Window, UIFactory> ProcessWindowAfterInit { get; set; }
    }

    public static class IconUtilities
    {
        public static ImageSource ToImageSource(System.Drawing.Icon icon)
        {
            if (icon == null) return null;
            return Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
        }
    }
}

namespace NetSparkleUpdater
{
    public delegate Task CancelEventHandlerAsync(object sender, CancelEventArgs e);
    public delegate Task CloseApplicationAsync();

    public class SparkleUpdater : IDisposable
    {
        public SparkleUpdater(string appcastUrl, ISignatureVerifier signatureVerifier)
        {
            AppCastUrl = appcastUrl;
            SignatureVerifier = signatureVerifier;
        }

        public string AppCastUrl { get; }
        public ISignatureVerifier SignatureVerifier { get; }
        public Configuration Configuration { get; set; }
        public IUIFactory UIFactory { get; set; }
        public bool ShowsUIOnMainThread { get; set; }
        public SecurityProtocolType SecurityProtocolType { get; set; }

        /// <summary>Raised before the program exits to install an update.</summary>
        public event CancelEventHandler PreparingToExit;
        public event CancelEventHandlerAsync PreparingToExitAsync;
        /// <summary>Raised when an update is to be installed and the program must close.</summary>
        public event CloseApplicationAsync CloseApplicationAsync;

        /// <summary>
        /// Looks for a newer version at the user's request. The update service can't be reached here,
        /// so no update is found and nothing is installed.
        /// </summary>
        public Task CheckForUpdatesAtUserRequest()
        {
            return Task.CompletedTask;
        }

        public void Dispose()
        {
            PreparingToExit = null;
            PreparingToExitAsync = null;
            CloseApplicationAsync = null;
        }
    }
}
