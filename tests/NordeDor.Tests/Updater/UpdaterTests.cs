using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;
using Kjs.AppLife.Update.Controller;
using MeltaTro;
using NordeDor.Common;
using NordeDor.Communication;
using Xunit;

namespace NordeDor.Tests.Updater
{
    /// <summary>
    /// The student-PC updater: the server names the current version, the update location (a local
    /// folder here) holds the signed packages, and a newer one is downloaded and unpacked over the
    /// folder MeltaTro runs from.
    /// </summary>
    public class UpdaterTests : IDisposable
    {
        /// <summary>Answers GetUpdateVersion with the version the test sets, in place of the server.</summary>
        class VersionServer : TransportClass
        {
            public string Version = "";
            public VersionServer(NordeDorSettings settings) : base(settings) { }

            public override int SyncServerCall(string strOut, ref string strIn, ref string strNotUsed)
            {
                strIn = "<NORDEDOR RET=\"0\"><DAT VER=\"" + Version + "\" /></NORDEDOR>";
                return 0;
            }
        }

        class Clock : TimeLord
        {
            public readonly List<int> Sleeps = new List<int>();
            public override void Sleep(int milliseconds) { Sleeps.Add(milliseconds); }
            public override void SetInterval(Action callback, int time) { }
        }

        class Reporter : IErrorReporter
        {
            public readonly List<string> Reports = new List<string>();
            public void Report(string errorText) { Reports.Add(errorText); }
        }

        readonly string location = NordeDor.Tests.Common.CommonTestFiles.NewFile("updates");
        readonly string marker = "applied-" + Guid.NewGuid().ToString("N") + ".txt";
        readonly string hostFolder = Path.GetDirectoryName(typeof(MeltaTro.Updater).Assembly.Location);
        readonly RSA key = RSA.Create();
        readonly NordeDorSettings settings = new NordeDorSettings { ShortName = "school" };
        readonly VersionServer server;
        readonly UpdaterService service;
        readonly MeltaTro.Updater updater;

        public UpdaterTests()
        {
            Directory.CreateDirectory(location);
            server = new VersionServer(settings);
            service = new UpdaterService(location);
            updater = new MeltaTro.Updater(service, new MessageClass(settings, server), settings, "token");
        }

        public void Dispose()
        {
            File.Delete(Path.Combine(hostFolder, marker));
        }

        /// <summary>Puts a package signed with the test's key into the update location and returns its version.</summary>
        Version Publish(byte[] package)
        {
            // A fresh version each time, so no package downloaded by an earlier run is taken for it.
            Version version = new Version(1, 0, 0, new Random().Next(1, int.MaxValue));
            string file = version + ".zip";
            File.WriteAllBytes(Path.Combine(location, file), package);
            new XElement("updates", new XElement("update",
                new XAttribute("application", Guid.Empty), new XAttribute("version", version), new XAttribute("file", file),
                new XAttribute("signature", Convert.ToBase64String(key.SignData(package, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)))))
                .Save(Path.Combine(location, "updates.xml"));
            return version;
        }

        byte[] MarkerPackage()
        {
            using (MemoryStream ms = new MemoryStream())
            {
                using (ZipArchive zip = new ZipArchive(ms, ZipArchiveMode.Create))
                using (StreamWriter w = new StreamWriter(zip.CreateEntry(marker).Open()))
                    w.Write("new version");
                return ms.ToArray();
            }
        }

        /// <summary>
        /// The private half of the key UpdaterService ships with is the publisher's, so packages are
        /// signed with the test's key and its public half goes where UpdaterService put the shipped one.
        /// </summary>
        void TrustTestKey()
        {
            UpdateController controller = (UpdateController)typeof(UpdaterService)
                .GetField("mUpdateController", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(service);
            controller.PublicKeyToken = key.ToXmlString(false);
        }

        [Fact]
        public void ANewerVersionAtTheUpdateLocationIsDownloadedAndApplied()
        {
            TrustTestKey();
            server.Version = Publish(MarkerPackage()).ToString();

            updater.GetUpdate();

            Assert.Equal("new version", File.ReadAllText(Path.Combine(hostFolder, marker)));
            Assert.True(service.CurrentUpdateIsDownloaded);
            Assert.False(service.LastUpdateWasError);
            Assert.False(updater.Updating);
        }

        [Fact]
        public void NoNewerVersionOnTheServerDoesNothing()
        {
            TrustTestKey();
            Publish(MarkerPackage());
            server.Version = typeof(MeltaTro.Updater).Assembly.GetName().Version.ToString();

            updater.GetUpdate();

            Assert.False(File.Exists(Path.Combine(hostFolder, marker)));
            Assert.Null(service.AllUpdates);
        }

        [Fact]
        public void APackageNotSignedWithTheShippedKeyIsNotApplied()
        {
            server.Version = Publish(MarkerPackage()).ToString();

            updater.GetUpdate();

            Assert.True(service.CurrentUpdateIsDownloaded);
            Assert.False(File.Exists(Path.Combine(hostFolder, marker)));
        }

        [Fact]
        public void NothingAtTheUpdateLocationFailsCleanly()
        {
            server.Version = "9.0.0.0";

            updater.GetUpdate();

            Assert.Null(service.AllUpdates);
            Assert.False(updater.Updating);
        }

        [Fact]
        public void AFailedUpdateIsReportedAndHoldsTheNextCheckBackFiveHours()
        {
            TrustTestKey();
            server.Version = Publish(Encoding.ASCII.GetBytes("not a zip")).ToString();
            updater.GetUpdate();
            Assert.True(service.LastUpdateWasError);

            Reporter reporter = new Reporter();
            Clock clock = new Clock();
            new MonitorUpdater(location, "token", reporter, clock).Start();

            Assert.Equal(service.LastErrorText, Assert.Single(reporter.Reports));
            Assert.InRange(Assert.Single(clock.Sleeps), 5 * 3600000 - 60000, 5 * 3600000);
        }
    }
}
