using System;
using System.Collections.Generic;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;
using Xunit;

namespace NordeDor.Tests.Communication
{
    public class MessageClassTests
    {
        /// <summary>
        /// Hands each request to the test and answers with a fixed reply, in place of the HTTP post.
        /// </summary>
        class ScriptedTransport : TransportClass
        {
            public string Reply = "";
            public readonly List<string> Sent = new List<string>();

            public ScriptedTransport(NordeDorSettings settings) : base(settings) { }

            public override int SyncServerCall(string strOut, ref string strIn, int nMaxTries)
            {
                Sent.Add(strOut);
                strIn = Reply;
                return 0;
            }

            public override int SyncServerCall(string strOut, ref string strIn, ref string strNotUsed)
            {
                return SyncServerCall(strOut, ref strIn, 1);
            }
        }

        readonly NordeDorSettings settings;
        readonly ScriptedTransport server;
        readonly MessageClass srv;

        public MessageClassTests()
        {
            NordeDorSettings.FileName = NordeDor.Tests.Common.CommonTestFiles.NewFile("dexter.dat");
            settings = new NordeDorSettings { ShortName = "school" };
            server = new ScriptedTransport(settings);
            srv = new MessageClass(settings, server);
        }

        [Fact]
        public void SignOnSendsTheCredentialsAndReadsTheUser()
        {
            Guid node = Guid.NewGuid(), token = Guid.NewGuid();
            server.Reply = "<NORDEDOR RET=\"0\"><DAT NID=\"" + node + "\" UID=\"ann\" FSN=\"Ann\" DUT=\"1\" VRS=\"5.5.21.0\" AUT=\"0\" LGX=\"1\" ATK=\"" + token + "\" MOD=\"Welcome\" />"
                + "<PREFERENCES>" + new UserPreferences { AttentionMessage = "Eyes here" }.Serialize() + "</PREFERENCES></NORDEDOR>";
            UserInfo user = new UserInfo();
            UserPreferences prefs = null;
            string motd = "";

            Assert.Equal(0, srv.SignOn("school", "Ann", "secret", ref user, false, ref prefs, ref motd));

            XElement trn = XElement.Parse(Assert.Single(server.Sent)).Element("SRV").Element("TRN");
            Assert.Equal(((int)NordeDorReqSRV.SignOn).ToString(), trn.Parent.Attribute("TRN").Value);
            Assert.Equal("ann", trn.Attribute("UID").Value);
            Assert.Equal(NordeDorCrypto.GetHased("secret"), trn.Attribute("PWD").Value);
            Assert.Equal(node, user.gNodeID);
            Assert.Equal(token, user.gAuthToken);
            Assert.Equal(1, user.nDUserTypeID);
            Assert.Equal("Welcome", motd);
            Assert.Equal("Eyes here", prefs.AttentionMessage);
            // The server's logging default is kept in the settings file.
            Assert.Equal(1, NordeDorSettings.Load().LoggingDefault);
        }

        [Fact]
        public void SignOnRefusesAServerOlderThan54()
        {
            server.Reply = "<NORDEDOR RET=\"0\"><DAT NID=\"" + Guid.NewGuid() + "\" VRS=\"5.3.0.0\" /></NORDEDOR>";
            UserInfo user = new UserInfo();
            UserPreferences prefs = null;
            string motd = "";
            Assert.Equal(900010094, srv.SignOn("school", "ann", "pw", ref user, false, ref prefs, ref motd));
        }

        [Theory]
        [InlineData("<OTHER RET=\"0\" />", 900000005)]
        [InlineData("<NORDEDOR MSG=\"x\" RET=\"0\" />", 900000016)]
        [InlineData("<NORDEDOR RET=\"abc\" />", 900000000)]
        [InlineData("", 900000000)]
        public void RepliesWithoutALeadingRetAreRejected(string reply, int expected)
        {
            server.Reply = reply;
            Assert.Equal(expected, srv.ComCheck());
        }

        [Fact]
        public void AFailedReplyReturnsTheServerCodeAndItsMessage()
        {
            server.Reply = "<NORDEDOR RET=\"800000001\" MSG=\"No such school here\" />";
            Assert.Equal(800000001, srv.ComCheck());
            Assert.Equal("No such school here", Errors.getMessage(800000001));
        }

        [Fact]
        public void GroupsAreSentInsideGrpAndReadBack()
        {
            Guid node = Guid.NewGuid(), cls = Guid.NewGuid();
            StoredGroups groups = new StoredGroups();
            groups.AddGroupList(new GroupList(new List<string> { "u1", "u2" }));
            server.Reply = "<NORDEDOR RET=\"0\" />";
            Assert.Equal(0, srv.SaveGroups(node, cls, groups));
            XElement grp = XElement.Parse(server.Sent[0]).Element("SRV").Element("TRN").Element("GRP");
            Assert.Equal(cls.ToString(), grp.Parent.Attribute("CID").Value);

            server.Reply = "<NORDEDOR RET=\"0\">" + grp.ToString(SaveOptions.DisableFormatting) + "</NORDEDOR>";
            StoredGroups loaded = null;
            Assert.Equal(0, srv.GetGroups(node, cls, ref loaded));
            Assert.Equal(new[] { "u1", "u2" }, Assert.Single(loaded.groupsList).userList);
        }
    }
}
