// Stand-in for the central server: the diagnostics log service (SOAP, NordeDorLog and
// NordeDorMessage, which store what they receive) and the cloud app catalogue (a JSON list).
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;
using NordeDor.Common;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Diag = "http://diag.nordedor.com/";

        /// <summary>
        /// One SOAP 1.1 call of the log service; the result is the retInfo text NordeDorSend and
        /// the diagnostics sender read (retCode 0 when stored).
        /// </summary>
        public string AnswerLogService(string body)
        {
            XElement call = XElement.Parse(body).Element(Soap + "Body").Elements().First();
            string argument = (string)call.Elements().FirstOrDefault() ?? "";
            int ret;
            lock (sync)
                ret = call.Name == Diag + "NordeDorLog" ? StoreLogChunk(argument)
                    : call.Name == Diag + "NordeDorMessage" ? StoreMessage(argument) : Errors.ERR_UNKNOWN_TRANSACTION;
            Console.WriteLine("log service " + call.Name.LocalName + " -> " + ret);
            XElement result = new XElement("retInfo", new XElement("retCode", ret), new XElement("retMessage", ret == 0 ? "" : Errors.getMessage(ret)));
            return new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(Diag + (call.Name.LocalName + "Response"),
                    new XElement(Diag + (call.Name.LocalName + "Result"), result.ToString(SaveOptions.DisableFormatting)))))).ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>
        /// A LOGDATA chunk: its bytes (sLogChunk, nChunkBytesRead of them) are appended to
        /// logs/sDirectory/sFileName in the order they come; the first one's subject and body go
        /// to report.txt, sSendComplete marks the upload complete.
        /// </summary>
        int StoreLogChunk(string xml)
        {
            XElement data;
            byte[] chunk;
            try
            {
                data = XElement.Parse(xml);
                chunk = Convert.FromBase64String((string)data.Element("sLogChunk") ?? "");
                if (chunk.Length != (int)data.Element("nChunkBytesRead"))
                    return Errors.ERR_LOGSERVICE_XML_READER_FAILED;
            }
            catch (Exception)
            {
                return Errors.ERR_LOGSERVICE_XML_READER_FAILED;
            }
            try
            {
                string dir = Path.Combine(Path.Combine(dataDir, "logs"), Path.GetFileName((string)data.Element("sDirectory") ?? "unnamed"));
                Directory.CreateDirectory(dir);
                using (FileStream fs = new FileStream(Path.Combine(dir, Path.GetFileName((string)data.Element("sFileName"))), FileMode.Append))
                    fs.Write(chunk, 0, chunk.Length);
                if (data.Element("sEmailBody") != null)
                    File.WriteAllText(Path.Combine(dir, "report.txt"), (string)data.Element("sEmailSubject") + Environment.NewLine +
                        Encoding.UTF8.GetString(Convert.FromBase64String((string)data.Element("sEmailBody"))));
                if ((string)data.Element("sSendComplete") == "true")
                    File.WriteAllText(Path.Combine(dir, "complete"), (string)data.Element("version") ?? "");
                return 0;
            }
            catch (Exception)
            {
                return Errors.ERR_LOGSERVICE_FILE_WRITER_FAILED;
            }
        }

        /// <summary>
        /// A support message (DYTRAN SUB, TO, FROM, base64 body), kept under messages/.
        /// </summary>
        int StoreMessage(string xml)
        {
            XElement message;
            try
            {
                message = XElement.Parse(xml).Descendants("DYTRAN").First();
                message.Value = Encoding.UTF8.GetString(Convert.FromBase64String(message.Value));
            }
            catch (Exception)
            {
                return Errors.ERR_LOGSERVICE_MESSAGE_XMLREAD_FAIL;
            }
            string dir = Path.Combine(dataDir, "messages");
            Directory.CreateDirectory(dir);
            message.Save(Path.Combine(dir, DateTime.Now.ToString("yyyyMMddHHmmssfff") + "-" + Guid.NewGuid().ToString("N") + ".xml"));
            return 0;
        }

        /// <summary>
        /// The app bundles of the catalogue file whose name, or one of whose applications' names,
        /// holds the search term (any case); all of them for an empty term.
        /// </summary>
        public string AnswerApps(string term)
        {
            JArray bundles = JArray.Parse(File.ReadAllText(appsFile));
            term = term ?? "";
            Func<JToken, bool> match = o => ((string)o["name"] ?? "").IndexOf(term, StringComparison.OrdinalIgnoreCase) >= 0;
            return new JArray(bundles.Where(b => match(b) || (b["applications"] ?? new JArray()).Any(match))).ToString();
        }
    }
}
