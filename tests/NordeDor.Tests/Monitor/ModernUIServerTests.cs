using System.Diagnostics;
using System.IO;
using System.Threading;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using Xunit;

namespace NordeDor.Tests.Monitor
{
    public class ModernUIServerTests
    {
        [Fact]
        public void OpenApplications_RunsTheAppsInFenvoRiasSession()
        {
            StudentSide.StartIn("fenvoRia", true);
            ModernUIAppManager service = new ModernUIAppManager(Path.GetTempPath(), new LogService(), true);
            string dir = Path.Combine(Path.GetTempPath(), "monitor-open-" + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string marker = Path.Combine(dir, "opened.txt");
            string app = Path.Combine(dir, "app.sh");
            File.WriteAllText(app, "#!/bin/sh\necho \"$1\" > '" + marker + "'\n");
            Process.Start("chmod", "+x " + app).WaitForExit();
            try
            {
                MonitorEventAppPackage package = new MonitorEventAppPackage();
                package.Apps.Add(new ApplicationInfo { AppPath = app, Arguments = "chapter3" });

                Assert.Equal(0, service.OpenApplications(package));
                for (int i = 0; i < 50 && !File.Exists(marker); i++)
                    Thread.Sleep(100);
                Assert.Equal("chapter3", File.ReadAllText(marker).Trim());
            }
            finally
            {
                // The manager keeps fenvoRia running from its first successful call on.
                service.bKeepProcRunning = false;
                if (service.thrdProcWatch != null)
                    service.thrdProcWatch.Join(5000);
                // fenvoRia is ended as the service's stop ends it, so later tests' helpers get its port.
                StudentSide.EndAsTheServiceStops(service);
                Directory.Delete(dir, true);
            }
        }
    }
}
