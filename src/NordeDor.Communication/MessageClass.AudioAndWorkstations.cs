/*
 * Builds client requests for image upload, audio file transfer and lab workstation and MCR session
 * calls, all following one pattern. Each method writes a NORDEDOR > SRV > TRN XML envelope into a
 * NordeDorTranWriter. The message id goes on SRV's TRN attribute and the arguments go on TRN as
 * attributes; the method then sends writer.Out through this.http.SyncServerCall. A transport
 * failure is returned as is; otherwise GetRetCode reads the server's return code from a
 * NordeDorTranReader over the response, and only an accepted code leads on to reading data from a
 * DAT or BIN element or into a DataSet. Exceptions while parsing are caught, logged through Log
 * and reported as ReturnCodes.ERROR_MESSAGE_RD, so the parse step gives callers an int code
 * instead of an exception.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Net;
using System.Xml.Serialization;
using System.Security.Principal;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Net.Security;
using NordeDor.Common;

namespace NordeDor.Communication
{
    public partial class MessageClass
    {
        /// <summary>
        /// Uploads one image in slices of at most 100000 bytes, one server call per slice, all
        /// tagged with the same transaction id. The packet count is the number of whole slices plus
        /// one when bytes are left over: 250000 bytes gives 2 + 1 = 3 packets of 100000, 100000 and
        /// 50000 bytes, while exactly 200000 gives 2 packets. An empty array gives 0 packets, so no
        /// call is made and 0 is returned. The first failing code stops the loop, and slices sent
        /// before it stay sent.
        /// </summary>
        private int SaveImage41(Guid nodeID, byte[]  imgData, int checkSum, int height, int width, Guid imgID)
        {
            // Holds the last code; with zero packets this initial 0 is what the method returns.
            int ret = 0;
            // Running count of bytes already sent; it is only used to size the last slice.
            int mod = 0;
            int addornot = 1;   // if the byte count can be evenly divided by 100000, no extra packet is needed.
            if (imgData.Length % 100000 == 0)
            {
                addornot = 0;       // no extra packet need to be send. 
            }
            int numberofPacket = imgData.Length / 100000 + addornot;

            // One id for the whole image, sent as TID on every slice; each call to this method
            // starts a new transaction, even for the same imgID.
            Guid tranID = Guid.NewGuid();

            for (int i = 0; i < numberofPacket; i++)
            {
                NordeDorTranWriter writer = new NordeDorTranWriter();

                writer.Writer.WriteStartElement("NORDEDOR");
                writer.Writer.WriteAttributeString("REQ", "SRV");
                writer.Writer.WriteStartElement("SRV");
                // The MsgId value is cast to int and written as text; this attribute on SRV
                // selects the server operation.
                writer.Writer.WriteAttributeString("TRN", ((int)MsgId.PUT_IMAGE).ToString());
                writer.Writer.WriteStartElement("TRN");
                writer.Writer.WriteAttributeString("NID", nodeID.ToString());
                writer.Writer.WriteAttributeString("DID", imgID.ToString());
                writer.Writer.WriteAttributeString("TID", tranID.ToString());
                writer.Writer.WriteAttributeString("CHK", checkSum.ToString());
                writer.Writer.WriteAttributeString("HEI", height.ToString());
                writer.Writer.WriteAttributeString("WID", width.ToString());
                // LEN is the full image size and is repeated on every slice, while SLN below
                // carries this slice's own size.
                writer.Writer.WriteAttributeString("LEN", imgData.Length.ToString());
                // NUM counts from 1, so with 3 packets the slices are numbered 1, 2 and 3 against
                // TOT 3.
                writer.Writer.WriteAttributeString("NUM", (i + 1).ToString());
                writer.Writer.WriteAttributeString("TOT", numberofPacket.ToString());

                int onePacketLength = 100000;

                // Only the last slice can be shorter. By then mod equals i * 100000, so for 250000
                // bytes the last slice is 250000 - 200000 = 50000 bytes, and for exactly 200000
                // bytes it is a full 100000.
                if (i + 1 == numberofPacket)
                {// last Packet
                    onePacketLength = imgData.Length - mod;
                }

                writer.Writer.WriteAttributeString("SLN", onePacketLength.ToString());

                // The offset follows from the slice index because every earlier slice was a full
                // 100000 bytes.
                int startPosition = i * 100000;

                // The Base64 text of just this slice becomes the TRN element's content; the three
                // WriteEndElement calls then close TRN, SRV and NORDEDOR in that order.
                writer.Writer.WriteBase64(imgData, startPosition, onePacketLength);
                writer.Writer.WriteEndElement();
                writer.Writer.WriteEndElement();
                writer.Writer.WriteEndElement();
                // Flushed before writer.Out is read, so the buffered XML is complete when it is
                // sent.
                writer.Writer.Flush();

                string strResponse = "";

                ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

                if (ret != ReturnCodes.SUCCESS)
                    return (ret);

                NordeDorTranReader reader = new NordeDorTranReader(strResponse);
                // GetRetCode gives the server's verdict for this slice; a non-success code returns
                // before mod is advanced.
                ret = this.GetRetCode(ref reader);

                if (ret != ReturnCodes.SUCCESS)
                {
                    return (ret);
                }

                // Advanced only after the server accepted the slice, so mod always equals the
                // bytes acknowledged so far.
                mod = mod + onePacketLength;
            }
            return ret;
        }

        //  ***** Audio File calls *****
        public int DoesAudioExist(Guid nodeID, Guid audioID, ref int numOfNuggets)
        {
            // Asks the server about one audio item by node and audio id; on success numOfNuggets
            // receives the TOT value from the DAT element. numOfNuggets keeps the caller's value
            // when the reply has no DAT element or no TOT attribute, and the method still returns
            // the server's code in that case.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.AUDIO_EXISTS).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("AID", audioID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            // On a transport failure the response is not parsed and the code is returned
            // unchanged.
            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                // Advances the reader one node; the node reached is expected to be the DAT element
                // whose attributes carry the result.
                reader.Reader.Read();

                if (reader.Reader.Name != "DAT")
                    return (ret);

                // Walks every attribute of DAT; names other than TOT are ignored.
                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "TOT":
                            // Convert.ToInt32 throws on non-numeric text, which the catch below
                            // turns into ERROR_MESSAGE_RD.
                            numOfNuggets = Convert.ToInt32(reader.Reader.Value);
                            break;
                    }
                }
            }

            catch (Exception e)
            {
                // Replaces the server's success code so the caller learns that the reply could not
                // be read.
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int DeleteAudioFile( Guid nodeID, Guid audioID, Guid gClassID)
        {
            // Asks the server to delete one audio item, identified by node, audio id and gClassID
            // sent as CID; no data is read from the reply. The result is the transport code on a
            // transport failure, otherwise the code from GetRetCode, whether or not it is success.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.DELETE_AUDIO).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("AID", audioID.ToString());
            writer.Writer.WriteAttributeString("CID", gClassID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }
            return (ret);
        }

        public int GetAudioNugget(Guid gNodeID, Guid gAudioID, int nuggetNumber, int numOfNuggetsRequested, ref byte[] audioData)
        {
            // Fetches audio data starting at nuggetNumber for numOfNuggetsRequested nuggets and
            // decodes it into audioData. The reply must contain a BIN element whose LEN attribute
            // gives the byte count and whose content is Base64 data. audioData is replaced by a
            // new array only after the BIN element is found, so on any earlier return the caller's
            // array is left untouched.
            int ret = 0;
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.GET_AUDIO).ToString());	// Get Audio Nugget 
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("AID", gAudioID.ToString());
            writer.Writer.WriteAttributeString("NNUM", nuggetNumber.ToString());
            writer.Writer.WriteAttributeString("TOT", numOfNuggetsRequested.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            // This call passes an extra timeout value from HttpTimeouts for audio data, where the
            // other calls in this file use the overload without it.
            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3, (int)HttpTimeouts.AUDIO_DATA_CLT_SVR_COM_TIME_OUT);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            int length = 0;

            try
            {
                reader.Reader.Read();

                // Without a BIN element there is nothing to decode, so the method reports
                // ERROR_MESSAGE_RD_NO_DAT instead of success.
                if (reader.Reader.Name != "BIN")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "LEN":
                            // If LEN is absent, length stays 0, and the code below allocates an
                            // empty array and decodes nothing.
                            length = Convert.ToInt32(reader.Reader.Value);
                            break;
                    }
                }
                // Moves from the attribute back to the element so ReadBase64 reads its text
                // content.
                reader.Reader.MoveToContent();

                // Sized from LEN, so audioData.Length matches what the server declared; for LEN
                // 48000 the array holds 48000 bytes.
                audioData = new byte[length];

                // Decodes up to length bytes of the element's Base64 content into the new array,
                // starting at offset 0.
                reader.Reader.ReadBase64(audioData, 0, length);
            }

            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                // Logs through WriteFormatted with the code folded into the message text, where
                // the other methods call WriteError.
                Log.WriteFormatted("Error: " + ret, e.Message);
            }

            return (ret);

        }

        public int StartAudioSave(Guid nodeID, Guid gClassID, Guid audioID, string codec, int bitrate, int numOfNuggets, int nuggetSize, int fileLength)
        {

            // Announces an audio file to the server: the class id as GID, the audio id, the codec
            // text, the bitrate, the nugget size, the nugget count and the total file length in
            // bytes. Only the server's return code comes back, and nothing further is parsed. The
            // AID sent here is the same kind of id that SaveAudioNugget sends with each piece.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.START_AUDIO_SAVE).ToString());	// Get Audio Start 
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("GID", gClassID.ToString());
            writer.Writer.WriteAttributeString("AID", audioID.ToString());
            // The codec string is written as given; XmlWriter escapes markup characters in
            // attribute values.
            writer.Writer.WriteAttributeString("COD", codec);
            writer.Writer.WriteAttributeString("BIT", bitrate.ToString());
            writer.Writer.WriteAttributeString("SIZ", nuggetSize.ToString());
            writer.Writer.WriteAttributeString("TOT", numOfNuggets.ToString());
            writer.Writer.WriteAttributeString("FSZ", fileLength.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            return (ret);
        }

        public int SaveAudioNugget(Guid nodeID, Guid audioID, ref byte[] audioData, int nuggetNumber, int numOfNuggets, int nuggetSize)
        {
            // Uploads one audio nugget, numbered nuggetNumber out of numOfNuggets, as the Base64
            // content of the TRN element. LEN is the length of this array, while NSZ is the nugget
            // size given by the caller, so the two can differ, for example on a final nugget
            // shorter than the rest. Only the server's return code is read back.
            int ret = 0;
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.SEND_AUDIO).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("AID", audioID.ToString());
            writer.Writer.WriteAttributeString("LEN", audioData.Length.ToString());
            writer.Writer.WriteAttributeString("NUM", nuggetNumber.ToString());
            writer.Writer.WriteAttributeString("TOT", numOfNuggets.ToString());
            writer.Writer.WriteAttributeString("NSZ", nuggetSize.ToString());
            // Encodes the whole array from offset 0, so the caller must pass an array that holds
            // exactly this nugget's bytes.
            writer.Writer.WriteBase64(audioData, 0, audioData.Length);
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            return (ret);
        }

        //  ***** MCR calls *****
        public int StartMCRPull(Guid gNodeID, Guid AuthToken, Guid gDClassID, int nLabID, bool bOverride, ref Guid gWhoID, ref string strOverOwnerLab,
                                     ref string strOverOwnerClass, ref Guid gMCRID, ref int nInstID, ref int nDemoModeLimit, ref int nPartFileTransferSizeLimit,
                                     ref int WorkstationCount, ref string strOverOwnerLabFN, ref string strOverOwnerClassFN)
        {
            // Opens an MCR pull session for a class and lab. It sends the auth token, node, class,
            // lab, override flag and this machine's host name, addresses and MAC list, and when
            // the server accepts, the DAT attributes fill the ref outputs. Besides SUCCESS, four
            // warning codes about overriding or already owning an MCR also lead to parsing.
            // Outputs whose attributes are absent keep the caller's values, except gMCRID, which
            // starts as Guid.Empty.
            int ret = 0;
            // Reset first, so every early return, including a failed address lookup, leaves gMCRID
            // empty unless the server sent an MCR id.
            gMCRID = Guid.Empty;

            string strHostName = string.Empty;
            string strIPv4Address = string.Empty;
            string strIPv6Address = string.Empty;
            string strMacAddr = string.Empty;
            // Always sent as 0 from this method.
            int nMonitorType = 0;
            try
            {
                // Any exception from the MAC, host name or DNS lookups lands in the catch below
                // and stops the method before any request is made.
                strMacAddr = MacAddr.GetMacAddrs();
                strHostName = Dns.GetHostName();
                IPHostEntry host = Dns.GetHostEntry(Dns.GetHostName());
                // Keeps only the first IPv4 and the first IPv6 address in list order; a machine
                // with no address of one family sends an empty string for it.
                foreach (IPAddress ip in host.AddressList)
                {
                    if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork && strIPv4Address == string.Empty)
                        strIPv4Address = ip.ToString();
                    else if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 && strIPv6Address == string.Empty)
                        strIPv6Address = ip.ToString();
                }
            }
            catch (Exception e)
            {
                // A distinct code, so the caller can tell a local address lookup failure from a
                // server or transport failure.
                ret = ReturnCodes.ERROR_HTTP_GETADDR_RD;
                Log.WriteError(ret, e.Message);
                return (ret);
            }

            // writes to a memory
            NordeDorTranWriter writer = new NordeDorTranWriter();
            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.START_MCR_PULL).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("ATK", AuthToken.ToString());
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
            writer.Writer.WriteAttributeString("LID", nLabID.ToString());
            // bool.ToString() writes "True" or "False".
            writer.Writer.WriteAttributeString("OVR", bOverride.ToString());
            writer.Writer.WriteAttributeString("HOS", strHostName);
            writer.Writer.WriteAttributeString("IPA", strIPv4Address);
            writer.Writer.WriteAttributeString("IP6", strIPv6Address);
            writer.Writer.WriteAttributeString("MTI", nMonitorType.ToString());
            writer.Writer.WriteAttributeString("MAC", strMacAddr);
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            // Each listed warning is treated like success: parsing continues and the warning code
            // itself is returned. Any other code returns before the reply is read.
            if (ret != ReturnCodes.SUCCESS &&
                ret != ReturnCodes.WARNING_OVERRIDING_EXISTING_MCR &&
                ret != ReturnCodes.WARNING_OVERRIDING_EXISTING_LAB_MCR &&
                ret != ReturnCodes.WARNING_BECOMING_MCR_ALREADY_OWNED_BY_SELF &&
                ret != ReturnCodes.WARNING_MCR_ALREADY_OWNED_BY_SELF)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();

                // Here a missing DAT is an error, even when the code was success or one of the
                // warnings.
                if (reader.Reader.Name != "DAT")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "MCR":
                            // new Guid throws FormatException on malformed text, which the catch
                            // turns into ERROR_MESSAGE_RD; outputs read from earlier attributes
                            // stay assigned.
                            gMCRID = new Guid(reader.Reader.Value);
                            break;

                        case "WHO":
                            gWhoID = new Guid(reader.Reader.Value);
                            break;

                        case "OOL":
                            strOverOwnerLab = reader.Reader.Value;
                            break;

                        case "OOC":
                            strOverOwnerClass = reader.Reader.Value;
                            break;

                        case "IID":
                            nInstID = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "DML":
                            nDemoModeLimit = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "FSL":
                            nPartFileTransferSizeLimit = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "WCT":
                            WorkstationCount = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "LFN":
                            strOverOwnerLabFN = reader.Reader.Value;
                            break;

                        case "CFN":
                            strOverOwnerClassFN = reader.Reader.Value;
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                // A parse failure overrides an accepted warning code, so the caller sees only
                // ERROR_MESSAGE_RD.
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int MCRGetExpectedWks(Guid gNodeId, Guid gDClassId, int nLabId, Guid gMCRId, out DataSet ds)
        {
            // Gets the workstations expected for an MCR session, class and lab, and loads them
            // into a new DataSet. ds is assigned before anything else, as an out parameter must
            // be, so callers always get a DataSet, empty when the method returns early.
            int ret = 0;
            ds = new DataSet();

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.MCR_GET_EXPECTED_WKS).ToString());	// Get MCR Data
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeId.ToString());
            writer.Writer.WriteAttributeString("MCR", gMCRId.ToString());
            writer.Writer.WriteAttributeString("CID", gDClassId.ToString());
            writer.Writer.WriteAttributeString("LID", nLabId.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";
            string mimeType = string.Empty;
            // Uses the SyncServerCall overload that reports a MIME type; mimeType is not examined
            // afterwards.
            ret = http.SyncServerCall(writer.Out, ref strResponse, ref mimeType);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);
            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                // Read advances one node, MoveToContent skips whitespace, comments and similar
                // nodes to the next content node, and ReadXml then loads the DataSet from that
                // point.
                reader.Reader.Read();
                reader.Reader.MoveToContent();
                ds.ReadXml(reader.Reader);
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }
            return (ret);
        }

        public int FindLabWks(string strHostName, string strIPAddress, int nInstID,
                                ref Guid gWksID)
        {
            // Looks up a lab workstation by host name, IP address and nInstID, sending
            // settings.ShortName as SNM, and returns its id in gWksID from the WID attribute of
            // DAT. The message id here is written as a literal number, not taken from MsgId.
            // gWksID keeps the caller's value when WID is absent or on any error.
            int ret = 0;

            // Receives the MIME type from SyncServerCall; it is not read afterwards.
            string s = "";

            // writes to a memory
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", 4503.ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("SNM", settings.ShortName);
            writer.Writer.WriteAttributeString("HOS", strHostName);
            writer.Writer.WriteAttributeString("IPA", strIPAddress);
            writer.Writer.WriteAttributeString("IID", nInstID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";
            ret = this.http.SyncServerCall(writer.Out, ref strResponse, ref s);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();

                // A missing DAT is reported as ERROR_MESSAGE_RD_NO_DAT, with gWksID left
                // unchanged.
                if (reader.Reader.Name != "DAT")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "WID":
                            // new Guid on malformed WID text throws, and the catch reports it as
                            // ERROR_MESSAGE_RD.
                            gWksID = new Guid(reader.Reader.Value);
                            break;

                    }
                }
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int FindSetWks(string strHostName, string strIPAddress, string strIPV6Address, string strMacAddr, int nInstID,
                                ref Guid gWksID, ref int nMonitorType, ref bool WindowsAuthentication, ref string strDUserID, ref int nControlType)
        {
            // Sends this machine's host name, IPv4 and IPv6 addresses, MAC list, nInstID and the
            // client version from settings.Version, then reads back from DAT the workstation id,
            // monitor type, Windows authentication flag, user id and control type.
            int ret = 0;
            // These outputs are reset before the call, so an early return leaves empty or zero
            // values; nControlType is not reset and keeps the caller's value unless CTO is
            // present.
            gWksID = Guid.Empty;

            WindowsAuthentication = false;
            nMonitorType = 0;
            strDUserID = string.Empty;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.FIND_SET_WKS_4_DEMO_MODE).ToString());// 4523
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("HOS", strHostName);
            writer.Writer.WriteAttributeString("IPA", strIPAddress);
            writer.Writer.WriteAttributeString("IP6", strIPV6Address);
            writer.Writer.WriteAttributeString("MAC", strMacAddr);
            writer.Writer.WriteAttributeString("IID", nInstID.ToString());
            writer.Writer.WriteAttributeString("VRS", settings.Version);
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";
            string s = string.Empty;
            ret = this.http.SyncServerCall(writer.Out, ref strResponse, ref s);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();

                // Without DAT the outputs keep the reset values set above.
                if (reader.Reader.Name != "DAT")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "WID":
                            gWksID = new Guid(reader.Reader.Value);
                            break;

                        case "MTI":
                            nMonitorType = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "WAU":
                            // Convert.ToBoolean accepts "true" or "false" in any letter case; any
                            // other text throws and ends the parse with ERROR_MESSAGE_RD.
                            WindowsAuthentication = Convert.ToBoolean(reader.Reader.Value);
                            break;

                        case "DUS":
                            strDUserID = reader.Reader.Value;
                            break;

                        case "CTO":
                            nControlType = Convert.ToInt32(reader.Reader.Value);
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int GetFreeWksID(string strDUserID, string strMacAddrList, string strIPAddress, string strHostName, int nInstID, ref Guid gWksID)
        {
            // Asks the server for a free workstation id for a user, sending the user id, the start
            // of the MAC list, the IP address, the host name, nInstID and the client version. Both
            // string checks run before anything is sent and return distinct error codes, so an
            // empty user id or MAC list never reaches the server.
            int ret = 0;
            string mimeType = string.Empty;
            // DUser must have a name
            if (strDUserID == string.Empty)
                return ReturnCodes.ERROR_DUSER_ID_NOT_VALID;

            // Must have at least one MacAddress in the list
            if (strMacAddrList == string.Empty)
                return ReturnCodes.ERROR_MACADDRESS_NOT_VALID;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", 4524.ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("DUS", strDUserID);
            // Only the first 17 characters of the MAC list are sent. The list must be at least 17
            // characters long, because otherwise Substring throws ArgumentOutOfRangeException, and
            // this line is outside any try block.
            writer.Writer.WriteAttributeString("MAC", strMacAddrList.Substring(0, 17));
            writer.Writer.WriteAttributeString("IPA", strIPAddress);
            writer.Writer.WriteAttributeString("HOS", strHostName);
            writer.Writer.WriteAttributeString("IID", nInstID.ToString());
            writer.Writer.WriteAttributeString("VRS", settings.Version);
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, ref mimeType);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();

                if (reader.Reader.Name != "DAT")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "WID":
                            // gWksID is assigned only when WID is present; otherwise the caller's
                            // value stays.
                            gWksID = new Guid(reader.Reader.Value);
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int StopMCRPull(Guid gNodeID, Guid gAuthToken, Guid gMCRID, int nLabID)
        {
            // Ends an MCR pull session for a node, auth token and lab, with the session id sent as
            // MID where the other MCR calls use MCR. The result is the transport code or the
            // server's code, and nothing else is read.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.STOP_MCR_PULL).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            writer.Writer.WriteAttributeString("MID", gMCRID.ToString());
            writer.Writer.WriteAttributeString("LID", nLabID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = string.Empty;

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);
            return (ret);
        }

        public int MCRControl(Guid gWho, Guid gMCRID, string strDUserID, string strIPAddress, int nMonitorType, int nControlType,
                                int nInstID, ref Guid gNewMCRID, ref int nCommand, ref string strPendingDUserID, ref string strPendingDClassName,
                                ref string strFullName, out int nNoJoinReason)
        {
            // Exchanges control state for an MCR session. It sends the caller's ids, user,
            // address, monitor and control types and nInstID. From DAT it reads back a possibly
            // new MCR id, a command number, pending user and class names, a full name and a
            // no-join reason.
            int ret = 0;
            string mimeType = string.Empty;
            // Outputs reset here keep these defaults on any early return; nNoJoinReason must be
            // set because it is an out parameter. nCommand and strFullName are not reset and keep
            // the caller's values unless CMD or FNM arrive.
            gNewMCRID = Guid.Empty;
            strPendingDUserID = "";
            strPendingDClassName = "";
            nNoJoinReason = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.MCR_CONTROL).ToString());
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("WHO", gWho.ToString());
            writer.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            writer.Writer.WriteAttributeString("DUS", strDUserID);
            writer.Writer.WriteAttributeString("IPA", strIPAddress);
            writer.Writer.WriteAttributeString("MTY", nMonitorType.ToString());
            writer.Writer.WriteAttributeString("CTY", nControlType.ToString());
            writer.Writer.WriteAttributeString("IID", nInstID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, ref mimeType);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();

                if (reader.Reader.Name != "DAT")
                {
                    ret = ReturnCodes.ERROR_MESSAGE_RD_NO_DAT;
                    return (ret);
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    switch (reader.Reader.Name)
                    {
                        case "MCR":
                            gNewMCRID = new Guid(reader.Reader.Value);
                            break;

                        case "CMD":
                            // If Convert.ToInt32 fails here, outputs read from earlier attributes
                            // stay assigned while the method reports ERROR_MESSAGE_RD.
                            nCommand = Convert.ToInt32(reader.Reader.Value);
                            break;

                        case "DUS":
                            strPendingDUserID = reader.Reader.Value;
                            break;

                        case "DCN":
                            strPendingDClassName = reader.Reader.Value;
                            break;

                        case "FNM":
                            strFullName = reader.Reader.Value;
                            break;

                        case "NJR":
                            nNoJoinReason = Convert.ToInt32(reader.Reader.Value);
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int MCRGetTakenUserWks(Guid gNodeID, Guid gMCRID, ref DataSet dsData)
        {
            // Sends MsgId.MCR_GET_TAKEN_USER_WKS for a node and MCR id and loads the reply into
            // the caller's dsData. dsData must already refer to an object; a null reference
            // reaching ReadXml throws inside the try and is reported as ERROR_MESSAGE_RD. Nothing
            // is loaded when the transport or server code is not success.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.MCR_GET_TAKEN_USER_WKS).ToString());// 4505
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";

            ret = this.http.SyncServerCall(writer.Out, ref strResponse, 3);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);

            ret = this.GetRetCode(ref reader);

            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                // Same positioning as the other DataSet loaders: advance one node, move to the
                // next content node, then let ReadXml consume it.
                reader.Reader.Read();
                reader.Reader.MoveToContent();
                dsData.ReadXml(reader.Reader);
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }

            return (ret);
        }

        public int MCRGetActiveWks(Guid gNodeID, Guid gAuthToken, Guid gMCRID, Guid gDClassID, int nLabID, ref DataSet dsData)
        {
            // Sends MsgId.MCR_GET_ACTIVE_WKS with the node, auth token, MCR, class and lab ids and
            // loads the reply into the caller's dsData. It follows the same rules as
            // MCRGetTakenUserWks: it needs a non-null DataSet, loads nothing on a failed code, and
            // turns parse errors into ERROR_MESSAGE_RD. Unlike MCRGetExpectedWks, the caller owns
            // the DataSet instead of receiving a new one.
            int ret = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)MsgId.MCR_GET_ACTIVE_WKS).ToString());	// Get MCR Data
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
            writer.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
            writer.Writer.WriteAttributeString("LID", nLabID.ToString());
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();
            writer.Writer.Flush();

            string strResponse = "";
            string mimeType = string.Empty;
            // Uses the MIME type overload; mimeType goes unused afterwards.
            ret = http.SyncServerCall(writer.Out, ref strResponse, ref mimeType);

            if (ret != ReturnCodes.SUCCESS)
                return (ret);

            NordeDorTranReader reader = new NordeDorTranReader(strResponse);
            ret = this.GetRetCode(ref reader);
            if (ret != ReturnCodes.SUCCESS)
            {
                return (ret);
            }

            try
            {
                reader.Reader.Read();
                reader.Reader.MoveToContent();
                dsData.ReadXml(reader.Reader);
            }
            catch (Exception e)
            {
                ret = ReturnCodes.ERROR_MESSAGE_RD;
                Log.WriteError(ret, e.Message);
            }
            return (ret);
        }
    }
}
