using System;
using System.Linq;
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Monitor;
using Xunit;

namespace NordeDor.Tests.ElviLio
{
    /// <summary>
    /// What teacher and students exchange: session items (SDAT), command objects, monitor
    /// messages (MCR) and polls, written as text and read back.
    /// </summary>
    public class MessageRoundTripTests
    {
        private static Chat MakeChat()
        {
            return new Chat("kim", "11", "Kim Lee", "pat", "22", "Pat Moe", "Is this on the test?", "quote", true, SCode.Target);
        }

        private static void AssertSameChat(Chat expected, Chat actual)
        {
            Assert.Equal(NordeDorType.Chat, actual.MyType);
            Assert.Equal(expected.SenderName, actual.SenderName);
            Assert.Equal(expected.ReceiverID, actual.ReceiverID);
            Assert.Equal(expected.ChatMessage, actual.ChatMessage);
            Assert.Equal(expected.Quote, actual.Quote);
            Assert.Equal(expected.SendCode, actual.SendCode);
            Assert.Equal(expected.Moderator, actual.Moderator);
        }

        [Fact]
        public void CommandObject_SerializedAndLoaded_KeepsItsFields()
        {
            Chat chat = MakeChat();
            NordeDorSerializeArgs outArgs = new NordeDorSerializeArgs(NordeDorArgType.SerializeString);
            Assert.Equal(Errors.DK_ERR_NONE, chat.Serialize(outArgs));
            Assert.StartsWith("<CHAT ", outArgs.Data);

            NordeDorLoadArgs inArgs = new NordeDorLoadArgs(outArgs.Data, NordeDorArgType.LoadString, typeof(Chat));
            AssertSameChat(chat, (Chat)NordeDorObject.Load(inArgs));
            Assert.Equal(Errors.DK_ERR_NONE, inArgs.retCode);
        }

        [Fact]
        public void Load_OfBrokenText_ReturnsNullWithIncompatible()
        {
            NordeDorLoadArgs args = new NordeDorLoadArgs("<CHAT MESS=", NordeDorArgType.LoadString, typeof(Chat));

            Assert.Null(NordeDorObject.Load(args));
            Assert.Equal(Errors.DK_ERR_INCOMPATIBLE, args.retCode);
        }

        [Fact]
        public void SessionItem_RoundTrip_KeepsPayloadAndRouting()
        {
            Chat chat = MakeChat();
            SessionDataInfo info = new SessionDataInfo("11", chat) { PanelNumber = 3 };
            NordeDorSerializeArgs outArgs = new NordeDorSerializeArgs(NordeDorArgType.SerializeString);
            info.Serialize(outArgs);

            SessionDataInfo back = SessionDataInfo.Load(new NordeDorLoadArgs(outArgs.Data, NordeDorArgType.SDLoadServer));

            Assert.Equal("11", back.Originator);
            Assert.Equal(3, back.PanelNumber);
            AssertSameChat(chat, (Chat)back.Data);
            Assert.Equal("22", back.GetToNodeInfo());
        }

        [Fact]
        public void MonitorMessage_RoundTrip_KeepsAddressAndTypedPayload()
        {
            Guid wks = Guid.NewGuid();
            MonitorChat chat = MonitorChat.ConvertFromNordeDorChat(MakeChat());
            MCRMessageData msg = new MCRMessageData(wks, MonitorCommand.WKS_CHAT, chat) { gFromWho = Guid.NewGuid(), nFromWhoType = 1 };

            MCRMessageData back = MCRMessageData.xmlDeserialize(MCRMessageData.xmlSerialize(msg));

            Assert.Equal(wks, back.gToWho);
            Assert.Equal(msg.gFromWho, back.gFromWho);
            Assert.Equal(1, back.nFromWhoType);
            Assert.Equal(MonitorCommand.WKS_CHAT, back.nMCRCommand);
            AssertSameChat(MakeChat(), MonitorChat.ConvertToNordeDorChat((MonitorChat)back.oData));
        }

        [Fact]
        public void MonitorMessage_FileGroupPayload_KeepsItsFiles()
        {
            MonitorEventFileGroup group = new MonitorEventFileGroup { DUserID = "kim", RequestID = Guid.NewGuid() };
            group.Add(new MonitorEventFile("essay.docx", @"C:\essay.docx", "ModeratorLocation", 2048));
            group.Add(new MonitorEventFile("notes.txt", @"C:\notes.txt", "ModeratorLocation", 10));
            MCRMessageData msg = new MCRMessageData(1, MonitorCommand.SEND_FILEGROUP, group);

            MonitorEventFileGroup back = (MonitorEventFileGroup)MCRMessageData.xmlDeserialize(MCRMessageData.xmlSerialize(msg)).oData;

            Assert.Equal(group.GroupID, back.GroupID);
            Assert.Equal(group.RequestID, back.RequestID);
            Assert.Equal(2058, back.TotalLength);
            Assert.Equal(new[] { "essay.docx", "notes.txt" }, back.Files.Select(f => f.FileName));
            Assert.All(back.Files, f => Assert.Equal(group.GroupID, f.GroupID));
        }

        [Fact]
        public void Poll_RoundTrip_KeepsQuestionAndSortedAnswers()
        {
            DPoll poll = new DPoll { Question = "Which is a mammal?", Anonymous = true, CorrectAnswer = "B" };
            poll.SetAnswer("c", "Shark");
            poll.SetAnswer("A", "Trout");
            poll.SetAnswer("B", "Whale");

            DPoll back = DPoll.xmlDeserialize(DPoll.xmlSerialize(poll));

            Assert.Equal("Which is a mammal?", back.Question);
            Assert.True(back.Anonymous);
            Assert.Equal("B", back.CorrectAnswer);
            Assert.Equal("ABC", back.GetMCAnswersString());
            Assert.Equal("Whale", back.GetAnswer("B"));
        }
    }
}
