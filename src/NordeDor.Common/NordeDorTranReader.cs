using System.IO;
using System.Xml;

namespace NordeDor.Common
{
    /// <summary>
    /// Reads one reply from the server. The first Reader.Read() lands on the root element (an XML
    /// declaration in front of it is passed over here), as every GetRetCode expects; whitespace
    /// between elements is skipped.
    /// </summary>
    public class NordeDorTranReader
    {
        readonly XmlTextReader m_reader;

        public NordeDorTranReader(string strXml)
        {
            string xml = strXml ?? string.Empty;
            m_reader = new XmlTextReader(new StringReader(xml));
            m_reader.XmlResolver = null;
            m_reader.DtdProcessing = DtdProcessing.Prohibit;
            m_reader.WhitespaceHandling = WhitespaceHandling.None;
            if (xml.TrimStart().StartsWith("<?xml"))
                m_reader.Read();
        }

        public XmlTextReader Reader
        {
            get { return m_reader; }
        }
    }
}
