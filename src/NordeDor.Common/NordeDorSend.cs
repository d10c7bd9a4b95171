/*
 * Builds an XML request holding a subject, recipient, sender and a base64 encoded body, passes it
 * to NordeDorLogServer.NordeDorMessage, and reports the outcome through Log. Send calls
 * GetCommError to turn a WebException status into a numeric code, and getRetValue to read retCode
 * and retMessage from a retInfo reply. The constructors only set the four protected fields that
 * Send reads. Failures are written to the log rather than returned to the caller.
 */
using System;
using System.Text;
using System.Xml;
using System.Net;
using System.IO;

namespace NordeDor.Common
{
    public class NordeDorSend
    {
        /// <summary>
        /// These defaults remain when a shorter constructor is used: the two-argument form keeps
        /// recipient and sender, and the three-argument form keeps only the sender.
        /// </summary>
        protected string xStrSubject = "Test";
        protected string xStrBody = "This is a test.";
        protected string xStrTo = "support@mailer.example";
        protected string xStrFrom = "support@mailer.example";
  
        /// <summary>
        /// Constructor
        /// </summary>
        public NordeDorSend(string strSubject, string strBody)
        {
            xStrSubject = strSubject;
            xStrBody = strBody;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public NordeDorSend(string strSubject, string strBody, string strTo)
        {
            xStrSubject = strSubject;
            xStrBody = strBody;
            xStrTo = strTo;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public NordeDorSend(string strSubject, string strBody, string strTo, string strFrom)
        {
            xStrSubject = strSubject;
            xStrBody = strBody;
            xStrTo = strTo;
            xStrFrom = strFrom;
        }

        public void Send()
        {
            // Zero means success; a nonzero value comes either from GetCommError or from the
            // reply's retCode.
            int nRetCode = 0;

            try
            {
                // The body is sent as base64 of its UTF-8 bytes, so any characters, markup
                // included, survive as element text. Subject and addresses go as attributes
                // instead.
                byte[] bytes = Encoding.UTF8.GetBytes(xStrBody);

                NordeDorTranWriter requestWriter = new NordeDorTranWriter();

                // Request
                requestWriter.Writer.WriteStartElement("NORDEDOR");
                requestWriter.Writer.WriteAttributeString("REQ", "DYTRAN");

                requestWriter.Writer.WriteStartElement("DYTRAN");
                requestWriter.Writer.WriteAttributeString("SUB", xStrSubject);
                requestWriter.Writer.WriteAttributeString("TO", xStrTo);
                requestWriter.Writer.WriteAttributeString("FROM", xStrFrom);
                requestWriter.Writer.WriteBase64(bytes, 0, bytes.Length);
                requestWriter.Writer.WriteEndElement();

                requestWriter.Writer.WriteEndElement();
                requestWriter.Writer.Flush();

                string strRequest = requestWriter.Out;
                NordeDorLogServer logServer = new NordeDorLogServer();
                string strResponse = string.Empty;
                try
                {
                    strResponse = logServer.NordeDorMessage(strRequest);
                }
                catch (WebException we)
                {
                    nRetCode = GetCommError(we);
                }
                // GetCommError never returns zero, so a failed call always takes the else branch
                // and the empty response is never parsed.
                if (nRetCode == 0)
                {
                    string strM = string.Empty;
                    int nRetError = getRetValue(strResponse, ref nRetCode, ref strM);
                    // A parse failure adds nothing here, because getRetValue has already logged
                    // the exception. A successful parse can log two entries: one for a nonzero
                    // retCode and one for a non-empty retMessage.
                    if (nRetError == 0)
                    {
                        if (nRetCode != 0)
                        {
                            Log.WriteError(Errors.getMessage(nRetCode));
                        }
                        if (strM != string.Empty)
                        {
                            Log.WriteError(strM);
                        }
                    }
                }
                else
                {
                    Log.WriteError(Errors.getMessage(nRetCode));
                }
            }
            catch (Exception e)
            {
                Log.WriteError(e.Message);
            }
        }
        /// <summary>
        /// Each listed WebExceptionStatus maps to its own code, and any other status gives
        /// 900000000. ProtocolError is split further by a case-insensitive search of the message,
        /// so a message containing "Bad Gateway" gives 900001171.
        /// </summary>
        public static int GetCommError( WebException we)
        {
            int retError;
            switch (we.Status)
            {
                case WebExceptionStatus.ConnectFailure:
                    retError = 900001100;
                    break;
                case WebExceptionStatus.ConnectionClosed:
                    retError = 900001101;
                    break;
                case WebExceptionStatus.KeepAliveFailure:
                    retError = 900001102;
                    break;
                case WebExceptionStatus.MessageLengthLimitExceeded:
                    retError = 900001103;
                    break;
                case WebExceptionStatus.NameResolutionFailure:
                    retError = 900001104;
                    break;
                case WebExceptionStatus.Pending:
                    retError = 900001105;
                    break;
                case WebExceptionStatus.ProtocolError:
                    if (we.Message.ToLower().IndexOf("proxy authentication") != -1)
                    {
                        retError = 900001170;
                    }
                    else if (we.Message.ToLower().IndexOf("bad gateway") != -1)
                    {
                        retError = 900001171;
                        
                    }
                    else
                    {
                        retError = 900001106;
                    }
                    break;
                case WebExceptionStatus.ProxyNameResolutionFailure:
                    retError = 900001107;
                    break;
                case WebExceptionStatus.ReceiveFailure:
                    retError = 900001108;
                    break;
                case WebExceptionStatus.RequestCanceled:
                    retError = 900001109;
                    break;
                case WebExceptionStatus.SecureChannelFailure:
                    retError = 900001110;
                    break;
                case WebExceptionStatus.SendFailure:
                    retError = 900001111;
                    break;
                case WebExceptionStatus.ServerProtocolViolation:
                    retError = 900001112;
                    break;
                case WebExceptionStatus.Success:
                    retError = 900001113;
                    break;
                case WebExceptionStatus.Timeout:
                    retError = 900001114;
                    break;
                case WebExceptionStatus.TrustFailure:
                    retError = 900001115;
                    break;
                case WebExceptionStatus.UnknownError:
                    retError = 900001116;
                    break;
                default:
                    retError = 900000000;
                    break;
            }
            return retError;
        }
   
        /// <summary>
        /// Returns a parse status and fills the ref parameters from the reply. The first node read
        /// must be the retInfo element itself, otherwise 900000017 is returned and both refs are
        /// left untouched. Each text node is assigned to the latest element name, so a repeated
        /// retCode or retMessage keeps the last value, and other names are ignored.
        /// </summary>
        private int getRetValue(string sXmlData, ref int nErrCode, ref string sErrMessage)
        {
            XmlTextReader reader = new XmlTextReader(new StringReader(sXmlData));
            // With a null resolver, the reader does not fetch external resources that the reply
            // references.
            reader.XmlResolver = null;
            int nResult = 0;
            try
            {
                reader.Read(); //retInfo

                if (reader.Name != "retInfo")
                {
                    nResult = 900000017;
                    return nResult;
                }

                string sField = string.Empty;

                while (reader.Read())
                {
                    switch (reader.NodeType)
                    {
                        case XmlNodeType.Element:
                            sField = reader.Name;
                            break;
                        case XmlNodeType.Text:
                            switch (sField)
                            {
                                case "retCode":
                                    // A non-numeric retCode throws here and is handled by the
                                    // catch below.
                                    nErrCode = Convert.ToInt32(reader.Value);
                                    break;
                                case "retMessage":
                                    sErrMessage = reader.Value;
                                    break;
                            }
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                // The message receives the full exception text, while nErrCode keeps any value
                // read before the failure.
                nResult = 900007900;
                sErrMessage = e.ToString();
                Log.WriteException(e);
            }
            return nResult;
        }
    }
}
