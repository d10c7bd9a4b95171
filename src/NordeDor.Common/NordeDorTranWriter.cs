using System.IO;
using System.Xml;

namespace NordeDor.Common
{
    /// <summary>
    /// Builds one request for the server: the caller writes the elements through Writer, flushes
    /// it, and sends Out. No XML declaration is written, so Out starts with the root element.
    /// </summary>
    public class NordeDorTranWriter
    {
        readonly StringWriter m_sw = new StringWriter(System.Globalization.CultureInfo.InvariantCulture);
        readonly XmlTextWriter m_writer;

        public NordeDorTranWriter()
        {
            m_writer = new XmlTextWriter(m_sw);
            m_writer.Formatting = Formatting.None;
        }

        public XmlTextWriter Writer
        {
            get { return m_writer; }
        }

        /// <summary>
        /// The text written so far; call Writer.Flush first.
        /// </summary>
        public string Out
        {
            get { return m_sw.ToString(); }
        }
    }
}
