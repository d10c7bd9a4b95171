/*
 * Entry point that opens the modern-UI form only when launched with exactly two arguments, the
 * first being a fixed key; any other launch prints a dotted progress line and quits. The second
 * argument must either be "True" or start with a scenario prefix, which TestArgs runs on a
 * background task before the form's message loop starts. Each scenario parses app names from the
 * rest of that argument and drives a new ModernUIServer or URL blocker, so the scenario and the
 * form run side by side in one process.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using NordeDor.Monitor.Features.UrlBlock;
using NordeDor.Monitor.Features.AeroPeek;
using NordeDor.Monitor.Forms;
using NordeDor.Monitor.ModernUI.exe;

namespace ModernUIProcess
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // With a different argument count or a different key, the process prints dots for 15 ×
            // 500 ms = 7.5 seconds and returns without showing any window.
            if (args.Length != 2 || args[0] != "cassiusclay")
            {
                Console.Write("Processing.");
                for (var t = 0; t < 15; t++)
                {
                    Thread.Sleep(500);
                    Console.Write(".");
                }
                Console.WriteLine("\nFinished.");
                return;
            }
            // TestArgs runs first and may already have started a background scenario. The form
            // still opens when it returns true or when the second argument is exactly "True"; any
            // other value ends the process here.
            if (!TestArgs(args) && args[1] != "True")
                return;
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmModernUI());
        }

        /// <summary>
        /// Matches args[1] by prefix in a fixed order and starts at most one scenario on a
        /// thread-pool task, returning true once one is started. Each task shows a message box that
        /// blocks it until dismissed, then waits two seconds before acting. Only args[1] is read,
        /// and Main has already ensured there are two arguments.
        /// </summary>
        private static bool TestArgs(string[] args)
        {
            Console.WriteLine("STOP");
            if (args[1] == "go")
            {
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamUrlBlocker();
                });
                task.Start();
                return true;
            }
            if (args[1].StartsWith("black"))
            {
                // "blackG" also starts with "black", so the G suffix only switches on advanced
                // game detection within the same branch.
                var isGameDetection = args[1].StartsWith("blackG");                
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamBlacklistBlocking(args, isGameDetection);
                });
                task.Start();
                return true;
            }
            if (args[1].StartsWith("white"))
            {
                var isGameDetection = args[1].StartsWith("whiteG");                
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamWhitelistBlocking(args, isGameDetection);
                });
                task.Start();
                return true;
            }
            // Checked before the "close" branch because every "closeAll" value also starts with
            // "close"; an F right after it ("closeAllF") asks for forced closing.
            if (args[1].StartsWith("closeAll"))
            {
                var isForce = args[1].StartsWith("closeAllF");
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamCloseAll(args, isForce);
                });
                task.Start();
                return true;
            }
            if (args[1].StartsWith("close"))
            {
                var isForce = args[1].StartsWith("closeF");
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamClose(args, isForce);
                });
                task.Start();
                return true;
            }
            if (args[1].StartsWith("open"))
            {
                Console.WriteLine("Make it happen");
                var task = new Task(() =>
                {
                    MessageBox.Show("making it happen");
                    Thread.Sleep(2000);
                    TestParamOpenStoreApp(args);
                });
                task.Start();
                return true;
            }
            return false;
        }

        /// <summary>
        /// The text before the first colon is the command itself, so "close:notepad:calc" closes
        /// notepad and calc, each used as both internal name and file name.
        /// </summary>
        private static void TestParamClose(string[] args, bool isForce)
        {
            var apps = args[1].Split(':').Skip(1);
            var server = new ModernUIServer();
            server.CloseApplications(new MonitorEventAppPackage
            {
                ForceClose = isForce,
                Apps = apps.Select(appName => new ApplicationInfo { InternalName = appName, FileName = appName }).ToList()
            });
        }

        /// <summary>
        /// Sends a package that holds only the force flag and no Apps list.
        /// </summary>
        private static void TestParamCloseAll(string[] args, bool isForce)
        {
            var server = new ModernUIServer();
            server.CloseApplications(new MonitorEventAppPackage
            {
                ForceClose = isForce
            });
        }

        /// <summary>
        /// Splits on '|' rather than ':', so "open|A|B" opens A and B as app paths, and those paths
        /// may contain colons.
        /// </summary>
        private static void TestParamOpenStoreApp(string[] args)
        {
            var storeApps = args[1].Split('|').Skip(1);
            var server = new ModernUIServer();
            server.OpenApplications(new MonitorEventAppPackage
            {                               
                Apps = storeApps.Select(appName => new ApplicationInfo { AppPath = appName }).ToList()
            });            
        }

        private static void TestParamWhitelistBlocking(string[] args, bool isGameDetection)
        {
            var apps = args[1].Split(':').Skip(1);
            var arrayList = new ArrayList();
            foreach (var app in apps)
                arrayList.Add(new ProgramListing { InternalName = app, Title = app });

            // Applies rule 2 to the listed apps with modern-app blocking on and advanced game
            // detection set by the "whiteG" prefix.
            var state = new MonitorEventWksState
            {
                nAppsRule = 2,
                oAppsList = new ProgramList { programs = arrayList, UseBlockModernApps = true, UseAdvanceGameDetection = isGameDetection }
            };
            var server = new ModernUIServer();
            server.setMyState(state);

            // Holds that state for 30 seconds, then switches to rule 1 with an empty program list.
            // It waits 10 seconds more and ends the whole process, which closes the form as well.
            Thread.Sleep(30000);
            server.setMyState(new MonitorEventWksState { nAppsRule = 1, oAppsList = new ProgramList() });
            Thread.Sleep(10000);
            Environment.Exit(0);
        }

        private static void TestParamUrlBlocker()
        {
            // Applies the Deny filter mode with two google.com entries, then blocks Aero Peek
            // through its shared instance.
            var blocker = new LegacyUrlController("TEST");
            blocker.DoUrlFiltering((int)Definitions.URLFilter.Deny, new URLWhiteList
            {
                urls =
                    new List<UrlEntry>
                    {
                        new UrlEntry { urlEntry = "google.com" },
                        new UrlEntry { urlEntry = "www.google.com" }
                    }
            });
            AeroPeekBlocker.Instance.Block();
        }

        private static void TestParamBlacklistBlocking(string[] args, bool isGameDetection)
        {
            var apps = args[1].Split(':').Skip(1);
            var arrayList = new ArrayList();
            foreach (var app in apps)
                arrayList.Add(new ProgramListing { InternalName = app, Title = app });

            // Builds the list the same way as the whitelist test but uses rule 1. The state is set
            // once and never reverted, so it lasts until the process ends.
            var state = new MonitorEventWksState
            {
                nAppsRule = 1,
                oAppsList = new ProgramList { programs = arrayList, UseBlockModernApps = true, UseAdvanceGameDetection = isGameDetection }
            };
            var server = new ModernUIServer();
            server.setMyState(state);
        }
    }
}
