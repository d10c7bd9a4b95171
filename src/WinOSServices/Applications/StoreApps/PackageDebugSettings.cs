using System.Runtime.InteropServices;

namespace WinOSServices.Applications.StoreApps
{
    /// <summary>
    /// The Windows PackageDebugSettings COM class; cast it to IPackageDebugSettings.
    /// </summary>
    [ComImport]
    [Guid("B1AEC16F-2383-4852-B0E9-8F0B1DC66B4D")]
    public class PackageDebugSettings
    {
    }
}
