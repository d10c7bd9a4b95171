using System.IO;
using NordeDor.Common;
using NordeDor.Monitor;

namespace NordeDor.Host.Interface
{
    /// <summary>
    /// What the monitor needs before it starts: a server in the settings and the helper programs
    /// it starts in the student's session. Each missing item is logged.
    /// </summary>
    public class PreflightChecklist
    {
        public bool Verify()
        {
            bool ok = true;
            if (string.IsNullOrEmpty(NordeDorSettings.Load().Server))
            {
                Log.WriteFormatted("PREFLIGHT", "No server in the settings file " + NordeDorSettings.FileName);
                ok = false;
            }
            string dir = ApplicationInfo.getMonitorInstallDirectory();
            foreach (string helper in new[] { InteractionAppManager.DKINTERACTIONLONGNAME, ModernUIAppManager.DKMODERNUILONGNAME })
            {
                if (!File.Exists(Path.Combine(dir, helper)))
                {
                    Log.WriteFormatted("PREFLIGHT", "Helper program missing: " + Path.Combine(dir, helper));
                    ok = false;
                }
            }
            Log.WriteFormatted("PREFLIGHT", ok ? "All items present." : "Items missing; the monitor starts anyway.");
            return ok;
        }
    }
}
