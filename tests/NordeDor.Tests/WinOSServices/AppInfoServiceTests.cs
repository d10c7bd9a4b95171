using System;
using System.IO;
using IWshRuntimeLibrary;
using NordeDor.Common;
using NordeDor.ModernUITools;
using Xunit;

namespace NordeDor.Tests.WinOSServices
{
    public class AppInfoServiceTests
    {
        private static void WriteShortcut(string path, string target, string arguments)
        {
            IWshShortcut_Class link = (IWshShortcut_Class)new IWshShell_ClassClass().CreateShortcut(path);
            link.TargetPath = target;
            link.Arguments = arguments;
            link.Save();
        }

        [Fact]
        public void AppInfoFromFileInfo_DescribesTheProgramAShortcutStarts()
        {
            string dir = Path.Combine(Path.GetTempPath(), "appinfo-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                string program = Path.Combine(dir, "calc.exe");
                System.IO.File.Copy(typeof(AppInfoService).Assembly.Location, program);
                WriteShortcut(Path.Combine(dir, "Calculator.lnk"), program, "/s");
                WriteShortcut(Path.Combine(dir, "Gone.lnk"), Path.Combine(dir, "gone.exe"), "");

                AppInfoService service = new AppInfoService();
                ApplicationInfo app = service.AppInfoFromFileInfo(new FileInfo(Path.Combine(dir, "Calculator.lnk")));
                Assert.Equal("Calculator", app.Name);
                Assert.Equal("Calculator", app.ToString());
                Assert.Equal(program, app.AppPath);
                Assert.Equal("/s", app.Arguments);
                Assert.Equal("calc.exe", app.FileName);

                // A shortcut to a missing program, or a file that isn't a shortcut, lists nothing.
                Assert.Null(service.AppInfoFromFileInfo(new FileInfo(Path.Combine(dir, "Gone.lnk"))));
                Assert.Null(service.AppInfoFromFileInfo(new FileInfo(program)));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
