using NordeDor.Common;
using Xunit;

namespace NordeDor.Tests.Common
{
    public class TranXmlTests
    {
        [Fact]
        public void RequestIsWrittenWithoutDeclarationAndReplyIsReadFromItsRoot()
        {
            NordeDorTranWriter tw = new NordeDorTranWriter();
            tw.Writer.WriteStartElement("NORDEDOR");
            tw.Writer.WriteAttributeString("REQ", "SRV");
            tw.Writer.WriteStartElement("SRV");
            tw.Writer.WriteAttributeString("TRN", "63");
            tw.Writer.WriteEndElement();
            tw.Writer.WriteEndElement();
            tw.Writer.Flush();
            Assert.Equal("<NORDEDOR REQ=\"SRV\"><SRV TRN=\"63\" /></NORDEDOR>", tw.Out);

            NordeDorTranReader tr = new NordeDorTranReader(tw.Out);
            tr.Reader.Read();
            Assert.Equal("NORDEDOR", tr.Reader.Name);
            tr.Reader.MoveToFirstAttribute();
            Assert.Equal("REQ", tr.Reader.Name);
            Assert.Equal("SRV", tr.Reader.Value);
        }

        [Theory]
        [InlineData("<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<NORDEDOR RET=\"0\">\n  <DAT A=\"1\" />\n</NORDEDOR>")]
        [InlineData("<NORDEDOR RET=\"0\"><DAT A=\"1\" /></NORDEDOR>")]
        public void ReplyRootComesFirstAndWhitespaceIsSkipped(string reply)
        {
            NordeDorTranReader tr = new NordeDorTranReader(reply);
            tr.Reader.Read();
            Assert.Equal("NORDEDOR", tr.Reader.Name);
            tr.Reader.MoveToFirstAttribute();
            Assert.Equal("RET", tr.Reader.Name);
            tr.Reader.Read();
            Assert.Equal("DAT", tr.Reader.Name);
        }
    }
}
