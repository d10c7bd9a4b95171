using System.IO;
using NordeDor.Common;
using Xunit;

namespace NordeDor.Tests.Common
{
    public class SettingsTests
    {
        public SettingsTests()
        {
            NordeDorSettings.FileName = CommonTestFiles.NewFile("dexter.dat");
        }

        [Fact]
        public void SavedSettingsLoadBack()
        {
            NordeDorSettings settings = NordeDorSettings.Load();
            settings.Server = " srv.example ";
            settings.ShortName = "school";
            settings.SSL = true;
            settings.Port = 8443;
            settings.ProxySetting = NordeDorSettings.PROXY_CONFIG.NORDEDOR_PROXY;
            settings.ProxyAddress = "http://proxy.example:3128";
            settings.LoggingDefault = 1;
            settings.EncryptLog = false;
            Assert.True(settings.Save());

            NordeDorSettings loaded = NordeDorSettings.Load();
            Assert.Equal(0, loaded.RetCode);
            Assert.Equal("srv.example", loaded.Server);
            Assert.Equal("school", loaded.ShortName);
            Assert.Equal("https://srv.example:8443/dysrv40/dysrv40.aspx", loaded.ConnectionString);
            Assert.Equal("http://proxy.example:3128", loaded.ProxyAddress);
            Assert.True(loaded.Logging);
            Assert.False(loaded.EncryptLog);
        }

        [Fact]
        public void MissingOrBrokenFileGivesDefaultsWithAnError()
        {
            NordeDorSettings missing = NordeDorSettings.LoadJustLog();
            Assert.NotEqual(0, missing.RetCode);
            Assert.True(missing.EncryptLog);

            File.WriteAllText(NordeDorSettings.FileName, "not xml");
            NordeDorSettings broken = NordeDorSettings.Load();
            Assert.Equal(Errors.ERR_XML_READ, broken.RetCode);
        }

        [Fact]
        public void UserOverrideSwitchesLoggingOnAndBackToTheServerDefault()
        {
            // frmNordeDorOptions.btnLogging_Click: override 7 by the user, then -1 to undo it.
            NordeDorSettings settings = new NordeDorSettings { LoggingDefault = 0 };
            Assert.False(settings.Logging);
            settings.LoggingOverride = 7;
            Assert.True(settings.Logging);
            settings.LoggingOverride = -1;
            Assert.False(settings.Logging);
        }

        [Fact]
        public void ValidRejectsWhatCannotConnect()
        {
            NordeDorSettings settings = new NordeDorSettings();
            Assert.False(settings.Valid());
            Assert.NotEqual("", settings.Message);
            settings.Server = "srv";
            settings.ProxySetting = NordeDorSettings.PROXY_CONFIG.NORDEDOR_PROXY;
            Assert.False(settings.Valid());
            settings.ProxySetting = 0;
            Assert.True(settings.Valid());
            Assert.Equal("", settings.Message);
        }
        [Fact]
        public void CommunicationStringCarriesTheConnectionValues()
        {
            NordeDorCommunicationsParser parser = new NordeDorCommunicationsParser { Server = "srv.example", InstitutionName = "My School", SSL = true, Port = "8443" };
            string commString = string.Empty;
            Assert.True(parser.CreateCommunicationString(ref commString));

            NordeDorCommunicationsParser read = new NordeDorCommunicationsParser();
            Assert.True(read.ValidateCommunicationString(commString));
            read.ParseCommunicationString(commString);
            Assert.Equal(new object[] { "srv.example", "My School", true, "8443" }, new object[] { read.Server, read.InstitutionName, read.SSL, read.Port });

            Assert.False(read.ValidateCommunicationString("http://srv.example/"));
            Assert.False(new NordeDorCommunicationsParser { Server = "srv", Port = "x" }.CreateCommunicationString(ref commString));
        }

        [Fact]
        public void DeploymentGroupIsSharedThroughItsFileAndDefaultsWhenMissing()
        {
            TestPathProvider paths = new TestPathProvider();
            DeploymentGroupProvider provider = new DeploymentGroupProvider(null, null, paths);
            Assert.Equal(System.Guid.Empty, provider.Get().Secret);

            DeploymentGroup group = new DeploymentGroup { Secret = System.Guid.NewGuid() };
            provider.Save(group);
            Assert.Equal(group.Secret, new DeploymentGroupProvider(null, null, paths).Get().Secret);
        }

        class TestPathProvider : NordeDorPathProvider
        {
            readonly string folder = CommonTestFiles.NewFile("programdata") + System.IO.Path.DirectorySeparatorChar;

            public override string _ProgramDataFolder()
            {
                return folder;
            }
        }
    }
}
