/*
 * Builds and sends the MCR-family requests of MessageClass. Each method writes a NORDEDOR/SRV/TRN
 * XML envelope with a fresh NordeDorTranWriter: the SRV element's TRN attribute carries the
 * integer value of a NordeDorTrans member, and the inner TRN element carries the call's arguments
 * as attributes or raw child content. The finished text goes to the shared http member through
 * SyncServerCall, and the reply string is wrapped in a NordeDorTranReader. A non-zero transport
 * result is returned unchanged; otherwise GetRetCode supplies the result, and the query methods
 * then read a DAT element whose attributes fill ref outputs and whose content is loaded into a
 * DataSet. Every method returns an int code, with 0 meaning success.
 */
using System;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Data;
using System.Net;
using System.Runtime.InteropServices;
using System.Xml.Xsl;

using NordeDor.Common;

namespace NordeDor.Communication
{
    public partial class MessageClass
    {
        #region global-related
        #region MCR related
        /// <summary>
        /// Sends MCR_SETPOLLSTATE for a node, auth token and MCR id. It returns either the
        /// transport error or the server's return code, and reads nothing else from the reply.
        /// </summary>
        public int MCRSetPollState(Guid gNodeId, Guid gAuthToken, Guid gMCRID, String strPoll )
        {
            int nResult = 0;

            // Each call creates its own writer, so no state from one request carries into the next
            // through it.
            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            // The element nesting must stay balanced. Each WriteStartElement below is closed by a
            // WriteEndElement in reverse order before Flush, or the outgoing document is left
            // incomplete.
            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            // SRV node
            DKTranWriter.Writer.WriteStartElement("SRV");
            // The attribute holds the numeric value of the enum member, so renumbering
            // NordeDorTrans changes what the server receives.
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETPOLLSTATE).ToString());

            // TRN node
            DKTranWriter.Writer.WriteStartElement("TRN");
            // Guid.ToString with no format argument gives the hyphenated 36-character form, and
            // that is the text each id attribute carries.
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeId.ToString());
            DKTranWriter.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());            

            DKTranWriter.Writer.WriteStartElement("PLL");
            // WriteRaw inserts strPoll unescaped as the content of PLL, so the caller must pass a
            // well-formed XML fragment or text without markup characters. Otherwise the request
            // document is malformed.
            DKTranWriter.Writer.WriteRaw(strPoll);
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            //End SRV node
            DKTranWriter.Writer.WriteEndElement();
            //End NORDEDOR node
            DKTranWriter.Writer.WriteEndElement();

            // Flush must follow the last WriteEndElement and come before Out is read, so that
            // buffered writer output reaches it.
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            
            // Make call to server
            nResult = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            // On a transport failure strIn is never parsed; the caller sees only the
            // SyncServerCall code.
            if (nResult != 0) return nResult;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            // GetRetCode reads the code from the reply's TRN part, and that code is the method's
            // result.
            return GetRetCode(ref DKTranReader);
        }


        /// <summary>
        /// Reports a poll answer for one instance id. Unlike MCRSetPollState it sends no node id or
        /// auth token, only WHO, MCR, IID and PAN. MCAnswer goes in as an attribute, so
        /// WriteAttributeString escapes any markup characters in it.
        /// </summary>
        public int MCRSetPollAnswer(
            Guid gWho, 
            Guid gMCRID,
            int nInstID,
            String MCAnswer)
        {
            int nResult = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETPOLLANSWER).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("WHO",gWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR",gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("IID", nInstID.ToString());
            DKTranWriter.Writer.WriteAttributeString("PAN", MCAnswer);

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            
            // Make call to server
            nResult = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nResult != 0) return nResult;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }

        /// <summary>
        /// Sends upload progress for one instance id as the PCT attribute. The integer goes over as
        /// its decimal string with no range check here, so a value such as 150 or -5 reaches the
        /// server unchanged.
        /// </summary>
        public int MCRSetFileUploadPercent(Guid gWho, Guid gMCRID, int nInstID, int nFileUploadPercent)
        {
            int nResult = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETFILEUPLOADPERCENT).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("WHO", gWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("IID", nInstID.ToString());
            DKTranWriter.Writer.WriteAttributeString("PCT", nFileUploadPercent.ToString());

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;

            // Make call to server
            nResult = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nResult != 0) return nResult;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }

        /// <summary>
        /// Sends a locking state for an instance, addressed from gWho to gToWho, with an attention
        /// flag and message as attributes. The list string is written raw as the content of TRN
        /// itself, not inside a wrapper element.
        /// </summary>
        public int MCRSetLockingState(
             Guid gWho,
             Guid gMCRID,
             int nInstID,
             Guid gToWho,
             int nAttnFlag,
             String strAttnMgs,
             string list)
        {
            int nRet = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETLOCKINGSTATE).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("WHO", gWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("IID", nInstID.ToString());
            DKTranWriter.Writer.WriteAttributeString("TWH", gToWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("FLG", nAttnFlag.ToString());
            DKTranWriter.Writer.WriteAttributeString("ATM", strAttnMgs);
            // Writing raw content closes the TRN start tag, so every attribute must be written
            // before this call. list must also be a well-formed fragment, because it is not
            // escaped.
            DKTranWriter.Writer.WriteRaw(list);
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            string strIn = "";
            // All setters in this file except MCRAnswerPending use this SyncServerCall overload
            // with 3. The query methods use the overload that takes a ref string.
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }

        /// <summary>
        /// Sends MCR_SETURLBLOCKINGSTATE for target gToWho with a name attribute and strUrlBList
        /// written raw inside a URL element. nUrlBFlag is still serialized as URF, so the wire
        /// format keeps that attribute whatever value is passed.
        /// </summary>
        public int MCRSetUrlBState(
            Guid gNodeID,
            Guid gAuthToken,
            Guid gMCRID,
            Guid gToWho,
            String strUrlBName,
            int nUrlBFlag, // Deprecated - Leave it here for backwards compatibility with older clients
            String strUrlBList)
        {
            int nRet = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");

            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETURLBLOCKINGSTATE).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());            
            DKTranWriter.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("TWH", gToWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("URN", strUrlBName);
            DKTranWriter.Writer.WriteAttributeString("URF", nUrlBFlag.ToString());

            DKTranWriter.Writer.WriteStartElement("URL");
            // strUrlBList is inserted without escaping, so it must be a well-formed XML fragment.
            DKTranWriter.Writer.WriteRaw(strUrlBList);
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            string strIn = "";
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }

        /// <summary>
        /// Sends a file-receive state with node, auth token, sender, MCR and target ids as TRN
        /// attributes. sFileRequest is written raw, unescaped, inside an FLE element.
        /// </summary>
        public int MCRSetFileReceiveState(
            Guid gNodeID,
            Guid gAuthToken,
            Guid gWho,
            Guid gMCRID,
            int nInstID,
            Guid gToWho,
            String sFileRequest
            )
        {
            int nRet = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETFILERECEIVESTATE).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            DKTranWriter.Writer.WriteAttributeString("WHO", gWho.ToString());            
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("TWH", gToWho.ToString());
            DKTranWriter.Writer.WriteStartElement("FLE");
            DKTranWriter.Writer.WriteRaw(sFileRequest);
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            string strIn = "";
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }



        /// <summary>
        /// Answers a pending request for one instance id. ALW comes from bool.ToString, so it is
        /// the text True or False with a capital first letter.
        /// </summary>
        public int MCRAnswerPending(
            Guid gWho,
            Guid gMCRID,
            int nInstID,
            Boolean bAllow
            )
        {
            int nRet = 0;

            String bConnectionClosed = "";

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_ANSWERPENDING).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("WHO", gWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("IID", nInstID.ToString());
            DKTranWriter.Writer.WriteAttributeString("ALW", bAllow.ToString());

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.Flush();
            String strIn = "";
            
            // Make call to server
            int nResult = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nResult != 0) return nResult;

            NordeDorTranReader dr = new NordeDorTranReader(strIn);

            return GetRetCode(ref dr);

        }

        /// <summary>
        /// Tells the server which workstation id (TWH) took an answer and whether to block. BLK is
        /// written as True or False by bool.ToString.
        /// </summary>
        public int MCRAnswerTaken(
            Guid gNodeID,
            Guid gAuthToken,
            Guid gMCRID,
            Guid gTaken_Wks,
            Boolean bBlock)
        {
            int nRet = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_ANSWERTAKEN).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("TWH", gTaken_Wks.ToString());
            DKTranWriter.Writer.WriteAttributeString("BLK", bBlock.ToString());

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            string strIn = "";
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);

            return GetRetCode(ref DKTranReader);
        }

        /// <summary>
        /// Looks up lab data for this machine. It gathers the host name, a MAC address string, and
        /// the first IPv4 and IPv6 addresses, and sends them with the node id under
        /// MCR_GETDYKNOWLABS. It then reads the lab id from the DAT element's attributes and loads
        /// the DAT content into a new DataSet returned through ds.
        /// </summary>
        public int MCRGetNordeDorLabs(
            Guid gNodeID, 
            ref System.Data.DataSet ds,
            ref int nLabID)
        {
            int nRet = 0;
            String bConnectionClosed = "";
            String host = "";
            String ipaddr = string.Empty;
            String ip6addr = string.Empty;
            String macs = "";

            // nLabID is cleared first, so every failure path, including the early host-info
            // return, leaves 0 rather than the caller's old value. ds, by contrast, is replaced
            // only after the server has answered with code 0.
            nLabID = 0;
            
            try
            {
                // Any exception from the DNS lookups or MacAddr.GetMacAddrs ends the call with
                // ERROR_NORDEDOR_COULD_NOT_GETHOSTINFO before anything is sent.
                host = Dns.GetHostName();
                macs = MacAddr.GetMacAddrs();
                IPHostEntry ipe = Dns.GetHostEntry(Dns.GetHostName());
                // Determine computers IP addresses
                foreach (IPAddress ip in ipe.AddressList)
                {
                    // Only the first address of each family is kept, because the empty-string test
                    // stops later matches from overwriting it. If the list holds IPv4 addresses A
                    // then B, A is sent. A family with no address at all is sent as an empty
                    // attribute.
                    if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork && ipaddr == string.Empty)
                    {
                        ipaddr = ip.ToString();
                    }
                    else if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 && ip6addr == string.Empty)
                    {
                        ip6addr = ip.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_COULD_NOT_GETHOSTINFO;
                Log.WriteError(nRet, ex.Message);
                return nRet;
            }

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_GETDYKNOWLABS).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteAttributeString("HOS", host);
            DKTranWriter.Writer.WriteAttributeString("IPA", ipaddr);
            DKTranWriter.Writer.WriteAttributeString("IP6", ip6addr);
            DKTranWriter.Writer.WriteAttributeString("MAC", macs);
            DKTranWriter.Writer.WriteEndElement(); // end TRN

            DKTranWriter.Writer.WriteEndElement(); // end SRV

            DKTranWriter.Writer.WriteEndElement(); // end NORDEDOR
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;
                        
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            // A server-side error returns here, before ds is touched, so the caller's DataSet
            // reference is left as it was.
            if (nRet != 0) return nRet;

            // The DataSet is created before parsing. On an XML error or a missing DAT element, the
            // caller receives this new, possibly empty or partly filled set rather than its
            // previous one.
            ds = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                // This relies on GetRetCode leaving the reader just before the DAT element. Any
                // other element name ends the call with ERROR_NORDEDOR_XML_EXPECTED_DAT.
                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                // Walks every attribute of DAT and keeps only LAB_ID, ignoring the rest; if LAB_ID
                // is absent, nLabID stays 0. A non-numeric value makes Convert.ToInt32 throw,
                // which the catch below turns into ERROR_NORDEDOR_XMLERROR.
                while (DKTranReader.Reader.MoveToNextAttribute())
                {
                    switch (DKTranReader.Reader.Name)
                    {
                        case NordeDorTags.LAB_ID:
                            nLabID = Convert.ToInt32(DKTranReader.Reader.Value);
                            break;
                    }
                }

                // Read leaves the attribute position and moves to the node after DAT's start tag
                // before the DataSet load.
                DKTranReader.Reader.Read();
                
                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                ds.ReadXml(DKTranReader.Reader);               

            }
            catch (Exception ex)
            {
                // Any exception from attribute conversion or ReadXml ends up here. The error is
                // logged with its message, and the method still returns normally with this code.
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteError(nRet, ex.Message);
            }

            return nRet;
        }



        /// <summary>
        /// Requests the class list for a node under MCR_GETDCLASSES, sending only the node id. The
        /// reply is parsed as in MCRGetNordeDorLabs: DAT attributes first, then its content into a
        /// fresh DataSet.
        /// </summary>
        public int MCRGetDClasses(
            Guid gNodeID,
            ref System.Data.DataSet ds,
            ref Boolean bAllowDClass)
        {
            int nRet = 0;
            String bConnectionClosed = "";

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();
            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");
            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_GETDCLASSES).ToString());
            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteEndElement();  // end TRN
            DKTranWriter.Writer.WriteEndElement();  // end SRV
            DKTranWriter.Writer.WriteEndElement();  // end NORDEDOR
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            if (nRet != 0) return nRet;
            
            ds = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                // Only LAB_ALLOW_DCLASS is read. bAllowDClass is not reset beforehand, so when the
                // attribute is missing it keeps whatever the caller passed in. Convert.ToBoolean
                // accepts True or false in any letter case but throws on a value such as 1, which
                // ends in ERROR_NORDEDOR_XMLERROR.
                while (DKTranReader.Reader.MoveToNextAttribute())
                {
                    switch (DKTranReader.Reader.Name)
                    {
                        case NordeDorTags.LAB_ALLOW_DCLASS:
                            bAllowDClass = Convert.ToBoolean(DKTranReader.Reader.Value);
                            break;
                    }
                }

                DKTranReader.Reader.Read();

                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                ds.ReadXml(DKTranReader.Reader);              
              
            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                // Failures here are logged through WriteFormatted with the code in the text, while
                // MCRGetNordeDorLabs uses WriteError. The returned code is the same.
                Log.WriteFormatted("Error: " + nRet.ToString(), ex.Message);
            }

            return nRet;
        }


        /// <summary>
        /// Performs the MCR_INITMESSUP handshake, sending the short name and version from settings
        /// with no node id or auth token. From the reply it reads the server version, an instructor
        /// id and a default logging level from DAT's attributes, and the two URL allow lists from
        /// DAT's child elements. It then checks the server version against a minimum and saves a
        /// changed logging default to settings.
        /// </summary>
        public int MCRServiceInit(
            ref int nInstID,
            ref String strUrlAllow,
            ref String strUrlAppAllow)
        {
            int nRet = 0;
            String bConnectionClosed = "";

            // ResetVersion runs before the request is sent. ServerVersion is assigned below only
            // when the reply carries VERSION_COMPONENT.
            ResetVersion();

            // nInstID starts at 0 and loggingDefault at CONNECT_LISTEN, so a reply missing either
            // attribute leaves these values. That logging fallback can then be saved into settings
            // further down.
            nInstID = 0;
            int loggingDefault = (int)NordeDorLogging.CONNECT_LISTEN;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_INITMESSUP).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("SNM", settings.ShortName);
            DKTranWriter.Writer.WriteAttributeString("VRS", settings.Version);
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            // A transport or server error returns before ServerVersion is read or checked, and
            // before the logging setting is updated.
            if (nRet != 0) return nRet;


            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                // If the first node is not DAT, the method returns the 0 from GetRetCode at once,
                // skipping both the version check and the logging update. The query methods report
                // ERROR_NORDEDOR_XML_EXPECTED_DAT in this case instead.
                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    return nRet;
                }
                // Three attributes are read and the others are ignored. A non-numeric
                // INSTRUCTOR_ID or LOGGING_COMPONENT throws, which skips the rest of the parsing,
                // including both URL lists, and sets the code to ERROR_NORDEDOR_XMLERROR.
                while (DKTranReader.Reader.MoveToNextAttribute())
                {
                    switch (DKTranReader.Reader.Name)
                    {
                        case NordeDorTags.VERSION_COMPONENT:
                            ServerVersion = DKTranReader.Reader.Value;
                            break;
                        case NordeDorTags.INSTRUCTOR_ID:
                            nInstID = Convert.ToInt32(DKTranReader.Reader.Value);
                            break;
                        case NordeDorTags.LOGGING_COMPONENT:
                            loggingDefault = Convert.ToInt32(DKTranReader.Reader.Value);
                            break;
                    }
                }

                // Moves from the attributes to DAT's first child node; the depth of that node sets
                // the sibling level the loop walks.
                DKTranReader.Reader.Read();

                int initialDepth = DKTranReader.Reader.Depth;
                // Each ReadInnerXml on an element returns its inner markup and moves the reader
                // past its end tag, so each pass consumes one child of DAT, unknown ones included.
                // The loop stops at DAT's end tag, where the depth drops, or at end of input. The
                // two URL strings keep the caller's values if their elements are absent, and a
                // repeated element overwrites the earlier one.
                while (DKTranReader.Reader.Depth == initialDepth && !DKTranReader.Reader.EOF)
                {
                    switch (DKTranReader.Reader.Name)
                    {
                        case NordeDorTags.URL_LIST_ALLOW:
                            strUrlAllow = DKTranReader.Reader.ReadInnerXml();
                            break;
                        case NordeDorTags.URL_APP_LIST_ALLOW:
                            strUrlAppAllow = DKTranReader.Reader.ReadInnerXml();
                            break;
                        default:
                            DKTranReader.Reader.ReadInnerXml();
                            break;
                    }

                }
            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteError(nRet, ex.Message);
            }

            // Check to make sure we met the min server version here
            
            if (HelperTools.GetVersionNumber(ServerVersion) < 5030000) // < 5.3.0
            {
                // This check runs even when parsing failed, so a version below the minimum
                // replaces ERROR_NORDEDOR_XMLERROR with this code. GetVersionNumber results of
                // 5030000 and up pass.
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_VERSION_CHECK_FAIL;
            }

            // set the default logging value
            try
            {
                // A server value of -1 leaves the setting unchanged. Any other value that differs
                // from settings.LoggingDefault is stored and saved at once.
                if (loggingDefault != settings.LoggingDefault && loggingDefault != -1)
                {
                    settings.LoggingDefault = loggingDefault;
                    settings.Save();
                }
            }
            catch (Exception ex)
            {
                // A failed save is only logged; the method's return code is not changed by it.
                Log.WriteError("Error saving the default logging setting from the server");
                Log.WriteException(ex);
            }
            return nRet;
        }

        /// <summary>
        /// Fetches the global blocking rules for a node under MCR_GETGLOBALBLOCKINGRULES and loads
        /// DAT's content into a new dsBlockRules. No DAT attributes are read, so parsing goes
        /// straight from the DAT check to the DataSet load.
        /// </summary>
        public int MCRGetGlobalBlockingRules(
            Guid gNodeID, 
            ref System.Data.DataSet dsBlockRules)
        {
            int nRet = 0;
            String bConnectionClosed = "";

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_GETGLOBALBLOCKINGRULES).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            if (nRet != 0) return nRet;

            // Created only after a zero return code; on transport or server errors, dsBlockRules
            // keeps the caller's reference.
            dsBlockRules = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                DKTranReader.Reader.Read();

                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                dsBlockRules.ReadXml(DKTranReader.Reader);


            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteError(nRet, ex.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Uses the same request shape and parse as MCRGetGlobalBlockingRules but with
        /// MCR_GETGLOBALURLBLOCKINGRULES. The result also goes into a parameter named dsBlockRules.
        /// </summary>
        public int MCRGetGlobalUrlBRules(Guid gNodeID, ref System.Data.DataSet dsBlockRules)
        {
            int nRet = 0;
            String bConnectionClosed = "";

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_GETGLOBALURLBLOCKINGRULES).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            if (nRet != 0) return nRet;

            // On an XML failure after this point, the caller gets this new set, possibly empty,
            // with ERROR_NORDEDOR_XMLERROR or ERROR_NORDEDOR_XML_EXPECTED_DAT.
            dsBlockRules = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                DKTranReader.Reader.Read();

                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                dsBlockRules.ReadXml(DKTranReader.Reader);


            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteError(nRet, ex.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Matches MCRGetDClasses step for step except for the MCR_GETMODCOMBCLASSES transaction.
        /// bAllowDClass again keeps the caller's value when LAB_ALLOW_DCLASS is missing.
        /// </summary>
        public int MCRGetModCombinedClasses(
           Guid gNodeID,
            ref System.Data.DataSet ds,
            ref Boolean bAllowDClass)
        {
            int nRet = 0;
            String bConnectionClosed = "";

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_GETMODCOMBCLASSES).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();


            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            // Read TRN part of return XML document
            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            if (nRet != 0) return nRet;

            ds = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                while (DKTranReader.Reader.MoveToNextAttribute())
                {
                    switch (DKTranReader.Reader.Name)
                    {
                        case NordeDorTags.LAB_ALLOW_DCLASS:
                            bAllowDClass = Convert.ToBoolean(DKTranReader.Reader.Value);
                            break;
                    }
                }

                DKTranReader.Reader.Read();

                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                ds.ReadXml(DKTranReader.Reader);
            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteFormatted("Error: " + nRet.ToString(), ex.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Fetches the lab layout for LabID under NA_GETLABLAYOUT, sending the same machine details
        /// as MCRGetNordeDorLabs under different attribute names: NODE, LABID and HNM instead of
        /// NID and HOS. A host-info failure returns ERROR_NORDEDOR_NA_COULD_NOT_GETHOSTINFO. The
        /// DAT content is loaded into a new labs DataSet, and no DAT attributes are read.
        /// </summary>
        public int getNordeDorLabDisplays(Guid nodeid, int LabID, ref System.Data.DataSet labs)
        {

            int nRet = 0;
            String bConnectionClosed = "";
            String host = "";
            String ipaddr = string.Empty;
            String ip6addr = string.Empty;
            String macs = "";

            try
            {
                host = Dns.GetHostName();
                IPHostEntry ipe = Dns.GetHostEntry(Dns.GetHostName());
                // Here MacAddr is called after the host-entry lookup, so a DNS failure ends the
                // call before the MAC string is gathered.
                macs = MacAddr.GetMacAddrs();

                // Determine computers IP addresses
                foreach (IPAddress ip in ipe.AddressList)
                {
                    // Uses the same first-address-per-family rule as MCRGetNordeDorLabs, with an
                    // empty attribute for a missing family.
                    if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork && ipaddr == string.Empty)
                    {
                        ipaddr = ip.ToString();
                    }
                    else if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 && ip6addr == string.Empty)
                    {
                        ip6addr = ip.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_NA_COULD_NOT_GETHOSTINFO;
                Log.WriteError(nRet, ex.Message);
                return nRet;
            }

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.NA_GETLABLAYOUT).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NODE", nodeid.ToString());
            DKTranWriter.Writer.WriteAttributeString("LABID", LabID.ToString());
            DKTranWriter.Writer.WriteAttributeString("HNM", host);
            DKTranWriter.Writer.WriteAttributeString("IPA", ipaddr);
            DKTranWriter.Writer.WriteAttributeString("IP6", ip6addr);
            DKTranWriter.Writer.WriteAttributeString("MAC", macs);
            DKTranWriter.Writer.WriteEndElement();  // end TRN

            DKTranWriter.Writer.WriteEndElement();  // end SRV

            DKTranWriter.Writer.WriteEndElement();  // end NORDEDOR
            DKTranWriter.Writer.Flush();

            String strIn = String.Empty;
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, ref bConnectionClosed);
            if (nRet != 0) return nRet;

            NordeDorTranReader DKTranReader = new NordeDorTranReader(strIn);
            nRet = GetRetCode(ref DKTranReader);
            if (nRet != 0) return nRet;

            labs = new DataSet();
            try
            {
                DKTranReader.Reader.Read();   // read the <DAT> start-element

                if (DKTranReader.Reader.Name != NordeDorTags.DATA_COMPONENT)
                {
                    nRet = (int)ErrorCodes.ERROR_NORDEDOR_XML_EXPECTED_DAT;
                    return nRet;
                }

                DKTranReader.Reader.Read();

                // In order to load the XML into a dataset, need to be positions at the root of the document
                // i.e. the <DAT> node, so need to use MoveToContent to jump back up
                DKTranReader.Reader.MoveToContent();
                labs.ReadXml(DKTranReader.Reader);

            }
            catch (Exception ex)
            {
                nRet = (int)ErrorCodes.ERROR_NORDEDOR_XMLERROR;
                Log.WriteFormatted("Error: " + nRet.ToString(), ex.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Sends a chat state integer as CHT for the given node, auth token, user and MCR id.
        /// </summary>
        public int MCRSetChatState(
            Guid gNodeID,
            Guid gAuthToken,
            Guid gWho,
            Guid gMCRID,
            int nChatState)
        {
            int nRet = 0;

            NordeDorTranWriter DKTranWriter = new NordeDorTranWriter();

            DKTranWriter.Writer.WriteStartElement("NORDEDOR");
            DKTranWriter.Writer.WriteAttributeString("REQ", "SRV");

            DKTranWriter.Writer.WriteStartElement("SRV");
            DKTranWriter.Writer.WriteAttributeString("TRN", ((int)NordeDorTrans.MCR_SETCHATSTATE).ToString());

            DKTranWriter.Writer.WriteStartElement("TRN");
            DKTranWriter.Writer.WriteAttributeString("NID", gNodeID.ToString());
            DKTranWriter.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            DKTranWriter.Writer.WriteAttributeString("WHO", gWho.ToString());
            DKTranWriter.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            DKTranWriter.Writer.WriteAttributeString("CHT", nChatState.ToString());
            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();

            DKTranWriter.Writer.WriteEndElement();
            DKTranWriter.Writer.Flush();

            string strIn = "";
            nRet = http.SyncServerCall(DKTranWriter.Out, ref strIn, 3);
            // Only the SyncServerCall result is returned. strIn is filled but never parsed, so no
            // NordeDorTranReader is built and GetRetCode is not consulted.
            if (nRet != 0) return nRet;

            return nRet;
        }

        /// <summary>
        /// This shorter overload forwards to the full SessionControl with false as the third
        /// argument, plus a local flag starting false and a local int starting at 0. Whatever the
        /// full overload writes into those two locals is discarded, while the other ref values flow
        /// back to the caller.
        /// </summary>
        public int SessionControl(
            Guid gNodeID,
            Guid gClassID,
            ref int dClassUserTypeID,
            ref int roleTypeID,
            ref int sendWaitTime,
            ref int receiveWaitTime,
            ref int currentMID,
            int nTransaction)
        {
            Boolean bIgnoreClashResponse = false;
            int i = 0;
            return SessionControl(gNodeID, gClassID, false, ref dClassUserTypeID, ref roleTypeID, ref sendWaitTime, ref receiveWaitTime, ref currentMID, ref bIgnoreClashResponse, nTransaction, ref i);
        }

        #endregion
        #endregion
    }
}
