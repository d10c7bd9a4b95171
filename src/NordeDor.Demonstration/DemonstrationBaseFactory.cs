using System;

namespace NordeDor.Demonstration
{
    /// <summary>
    /// Picks the screen-change source for broadcasting: the Windows 8 desktop-duplication helper
    /// matching the process bitness on Windows 8 and later, none elsewhere (whole screens are
    /// sent then).
    /// </summary>
    public class DemonstrationBaseFactory
    {
        public virtual IDemonstrationBase CreateDemonstrationBase()
        {
            Version v = Environment.OSVersion.Version;
            if (Environment.OSVersion.Platform == PlatformID.Win32NT && (v.Major > 6 || (v.Major == 6 && v.Minor >= 2)))
                return new Win8DemonstationBase(Environment.Is64BitProcess);
            return null;
        }
    }
}
