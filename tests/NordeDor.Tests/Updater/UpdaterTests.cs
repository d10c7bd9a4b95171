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
using NordeDor.Tests.Communication;
using Xunit;

namespace NordeDor.Tests.Updater
{
    /// <summary>
    /// The student-PC updater: the server (stand-in) names the current version, the update location
    /// (a local folder here) holds the signed packages, and a newer one is downloaded and unpacked
    /// over the folder MeltaTro runs from.
    /// </summary>
    public class UpdaterTests : IClassFixture<StandInServer>, IDisposable
    {
        /// <summary>Answers GetUpdateVersion with the version the test sets (the stand-in's data names a newer one).</summary>
        class VersionServer : TransportClass
        {
            public string Version;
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
        readonly NordeDorSettings settings;
        readonly UpdaterService service;
        readonly MeltaTro.Updater updater;
        /// <summary>The version the stand-in tells the updater to be on.</summary>
        readonly Version serverVersion;

        public UpdaterTests(StandInServer server)
        {
            Directory.CreateDirectory(location);
            MessageClass client = server.Client();
            settings = NordeDorSettings.Load();
            string version;
            Assert.Equal(0, client.GetUpdateVersion(settings.ShortName, "token", out version));
            serverVersion = Version.Parse(version);
            service = new UpdaterService(location);
            updater = new MeltaTro.Updater(service, client, settings, "token");
        }

        public void Dispose()
        {
            File.Delete(Path.Combine(hostFolder, marker));
        }

        /// <summary>Puts a package for the server's version, signed with the test's key, into the update location.</summary>
        void Publish(byte[] package)
        {
            Version version = serverVersion;
            string file = version + ".zip";
            File.WriteAllBytes(Path.Combine(location, file), package);
            new XElement("updates", new XElement("update",
                new XAttribute("application", Guid.Empty), new XAttribute("version", version), new XAttribute("file", file),
                new XAttribute("signature", Convert.ToBase64String(key.SignData(package, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)))))
                .Save(Path.Combine(location, "updates.xml"));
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
            Publish(MarkerPackage());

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
            NordeDorSettings local = new NordeDorSettings { ShortName = "demo" };
            VersionServer sameVersion = new VersionServer(local) { Version = typeof(MeltaTro.Updater).Assembly.GetName().Version.ToString() };
            MeltaTro.Updater current = new MeltaTro.Updater(service, new MessageClass(local, sameVersion), local, "token");

            current.GetUpdate();

            Assert.False(File.Exists(Path.Combine(hostFolder, marker)));
            Assert.Null(service.AllUpdates);
        }

        [Fact]
        public void APackageNotSignedWithTheShippedKeyIsNotApplied()
        {
            Publish(MarkerPackage());

            updater.GetUpdate();

            Assert.True(service.CurrentUpdateIsDownloaded);
            Assert.False(File.Exists(Path.Combine(hostFolder, marker)));
        }

        [Fact]
        public void NothingAtTheUpdateLocationFailsCleanly()
        {
            updater.GetUpdate();

            Assert.Null(service.AllUpdates);
            Assert.False(updater.Updating);
        }

        [Fact]
        public void AFailedUpdateIsReportedAndHoldsTheNextCheckBackFiveHours()
        {
            TrustTestKey();
            Publish(Encoding.ASCII.GetBytes("not a zip"));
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
