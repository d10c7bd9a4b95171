/*
 * Wraps a set of server transactions. Each public method builds a NORDEDOR request whose REQ
 * attribute names an SRV or MCR child, puts a transaction number in that child's TRN attribute,
 * and places the parameters as attributes of a nested TRN element. It then sends the request with
 * http.SyncServerCall and parses the reply with NordeDorTranReader. Every method returns an int
 * code and passes a non-success transport result straight back. Most then call GetRetCode and keep
 * reading from the same reader, copying reply attributes into ref parameters, inner XML into
 * strings, base64 into byte arrays, or the body into a DataSet; MCRDataSend reads its RET
 * attribute itself. Parse exceptions inside the try blocks are logged and turned into 900010014.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using NordeDor.Common;

namespace NordeDor.Communication
{
    public partial class MessageClass
    {
        /// <summary>
        /// Sends transaction 5633 with the node and MCR ids and loads the reply body into dsData.
        /// The result is the transport code, the server code from GetRetCode, or 900010014 if
        /// ReadXml throws, in which case dsData may already hold part of the data.
        /// </summary>
        public int MCRGetPollAnswers(System.Guid gNodeID, System.Guid gMCRID, ref System.Data.DataSet dsData)
        {
            int retValue = NordeDorError.ERR_SUCCESS;			
			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						// The transaction number goes on the SRV element, while the child element,
						// also named TRN, carries the parameters as attributes.
						dtw.Writer.WriteAttributeString("TRN", 5633.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("NID", gNodeID.ToString());
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();
		
			string strIn="";
			string strResponseTag="";
			// strIn receives the reply text. On a non-success code, nothing below runs and strIn
			// is not parsed.
			retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			// dtr is passed by ref and reused, so the Read below continues from wherever
			// GetRetCode left the reader.
			retValue = this.GetRetCode(ref dtr);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			//read the data
			try{
				// Read steps one node past the return-code position, and MoveToContent skips
				// whitespace, comments and processing instructions so that ReadXml starts on an
				// element.
				dtr.Reader.Read();	
				dtr.Reader.MoveToContent();
				dsData.ReadXml(dtr.Reader);
			}
			catch(Exception e)
			{
				// Any failure while reading the data, such as malformed XML or a schema mismatch
				// in ReadXml, is logged with its message and reported as 900010014 instead of
				// being thrown.
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}
				
			return retValue;
        }

        /// <summary>
        /// Same request and reply handling as MCRGetPollAnswers, but with transaction number 5632.
        /// </summary>
        public int MCRGetPollAnswers50(System.Guid gNodeID, System.Guid gMCRID, ref System.Data.DataSet dsData)
        {
            int retValue = NordeDorError.ERR_SUCCESS;
            NordeDorTranWriter dtw = new NordeDorTranWriter();
            dtw.Writer.WriteStartElement("NORDEDOR");
            dtw.Writer.WriteAttributeString("REQ", "SRV");
            dtw.Writer.WriteStartElement("SRV");
            dtw.Writer.WriteAttributeString("TRN", 5632.ToString());
            dtw.Writer.WriteStartElement("TRN");
            dtw.Writer.WriteAttributeString("NID", gNodeID.ToString());
            dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());
            dtw.Writer.WriteEndElement();
            dtw.Writer.WriteEndElement();
            dtw.Writer.WriteEndElement();
            dtw.Writer.Flush();

            string strIn = string.Empty;
            string strResponseTag = string.Empty;
            retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);

            if (retValue != NordeDorError.ERR_SUCCESS)
            {
                return retValue;
            }

            NordeDorTranReader dtr = new NordeDorTranReader(strIn);
            retValue = this.GetRetCode(ref dtr);
            if (retValue != NordeDorError.ERR_SUCCESS)
            {
                return retValue;
            }

            //read the data
            try
            {
                dtr.Reader.Read();
                dtr.Reader.MoveToContent();
                dsData.ReadXml(dtr.Reader);
            }
            catch (Exception e)
            {
                retValue = 900010014;
                Log.WriteError(retValue, e.Message);
            }

            return retValue;
        }
        
        /// <summary>
        /// Sends transaction 4508 with the caller's identity and type ids, then copies the
        /// attributes of the reply's DAT element into the ref outputs. It also takes the inner XML
        /// of a following PRT element into strUrlPortList. Attributes the reply omits leave the
        /// matching ref string and nAttnFlags at the caller's values, and unknown attributes are
        /// ignored.
        /// </summary>
        public int MCRAttach(System.Guid gWho, System.Guid gMCRID, string strDUserID, int nMonitorTypeID, 
			int nControlTypeID, int nInstID, ref int nMID, ref string strWksName, ref string strDescription, 
			  ref int nAttnFlags, ref string strAppsName, ref string strUrlBName, ref int nMonitorIntervalTime, 
			    ref string strFullName, ref string strUrlPortList)
        {
			int retValue = NordeDorError.ERR_SUCCESS;
			string strResponseTag = "";
			//init variable
			nMID=0;
			nMonitorIntervalTime=0;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4508.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("WHO", gWho.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
								dtw.Writer.WriteAttributeString("DUS", strDUserID);	
								dtw.Writer.WriteAttributeString("MTY", nMonitorTypeID.ToString());	
								dtw.Writer.WriteAttributeString("CTY", nControlTypeID.ToString());	
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();
		
			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			//get output parameters
			string strNode;
			try{
				dtr.Reader.Read();			
				// After the return code, the next node must be the DAT element. Otherwise
				// 900000017 is returned and only the two zeroed outputs have changed.
				if(dtr.Reader.Name != "DAT")
				{
					retValue = 900000017;
					return retValue;
				}
				// MoveToNextAttribute walks DAT's attributes in document order. A non-numeric MID,
				// ATN or MIT makes Convert.ToInt32 throw, which ends in 900010014 with the
				// attributes seen before it already copied out.
				while(dtr.Reader.MoveToNextAttribute())
				{
					strNode =  dtr.Reader.Name;
					switch(strNode)
					{
						case "MID":
							nMID = Convert.ToInt32(dtr.Reader.Value);
						break;
						case "WKN":
							strWksName = dtr.Reader.Value;
						break;
						case "DES":
							strDescription = dtr.Reader.Value;
						break;
						case "ATN":
							nAttnFlags = Convert.ToInt32(dtr.Reader.Value);
						break;
						case "APP":
							strAppsName = dtr.Reader.Value;
						break;
						case "URL":
							strUrlBName= dtr.Reader.Value;
						break;
						case "MIT":
							nMonitorIntervalTime = Convert.ToInt32(dtr.Reader.Value);
						break;
						case "NAM":
							strFullName = dtr.Reader.Value;
						break;
					}
				}
					
				// Read from an attribute moves to the node after DAT. If that node is PRT, its
				// inner XML becomes strUrlPortList; any other element has its inner XML consumed
				// and discarded, and strUrlPortList keeps the caller's value.
				dtr.Reader.Read();
				strNode = dtr.Reader.Name;
				switch(strNode)
				{
					case "PRT":				        
						strUrlPortList = dtr.Reader.ReadInnerXml();
					    break;
				    default:
                        dtr.Reader.ReadInnerXml();
					break;
				}
						
			}
			catch(Exception e)
			{
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}
			
			return retValue;
		}

        /// <summary>
        /// Sends transaction 4509 with the same attributes as MCRAttach plus DEL, and returns the
        /// server's return code without reading any data.
        /// </summary>
        public int MCRDetach(System.Guid gWho, System.Guid gMCRID, string strDUserID, int nMonitorTypeID,
			int nControlTypeID, int nInstID, bool bHardDetach)
        {
			int retValue = NordeDorError.ERR_SUCCESS;
			string strResponseTag = "";

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4509.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("WHO", gWho.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
								dtw.Writer.WriteAttributeString("DUS", strDUserID);	
								dtw.Writer.WriteAttributeString("MTY", nMonitorTypeID.ToString());	
								dtw.Writer.WriteAttributeString("CTY", nControlTypeID.ToString());	
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
								// bool.ToString writes "True" or "False".
								dtw.Writer.WriteAttributeString("DEL", bHardDetach.ToString());	
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			return this.GetRetCode(ref dtr);
		}

        /// <summary>
        /// Unlike the SRV calls, this one sends REQ "MCR" with transaction 101 and embeds strData
        /// as raw content of the TRN element. It checks the reply root attributes itself instead of
        /// calling GetRetCode. On success it updates nMID and inMCR and enqueues into qIn the
        /// markup carried by each leading OBJ element.
        /// </summary>
        public int MCRDataSend(System.Guid gWhoID, System.Guid gAuthToken, int nWhoType, System.Guid gMCRID, 
			ref int nMID, ref bool inMCR, int nItemCount, string strData, ref System.Collections.Queue qIn, int nInstID)
        {
            // Writes a marker line to the raw log when strData contains both "MESS" and "SNME". It
            // does not change the request.
            if(strData.Contains("MESS") && strData.Contains("SNME"))
            {
                NordeDor.Common.Log.WriteRaw(System.Environment.NewLine + "Message made it to MCRDataSend." + System.Environment.NewLine);
            }
			int retValue = NordeDorError.ERR_SUCCESS;
			string strResponseTag = "";

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "MCR");
					dtw.Writer.WriteStartElement("MCR");
						dtw.Writer.WriteAttributeString("TRN", 101.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("WID", gWhoID.ToString());	
								dtw.Writer.WriteAttributeString("ATK", gAuthToken.ToString());	
								dtw.Writer.WriteAttributeString("WTP", nWhoType.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());
								dtw.Writer.WriteAttributeString("MID", nMID.ToString());	
								dtw.Writer.WriteAttributeString("NUM", nItemCount.ToString());
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
								// WriteRaw inserts strData without escaping after the attributes,
								// so it must already be well-formed XML or the request body will
								// be malformed.
								dtw.Writer.WriteRaw(strData);
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();
		
			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
						
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);
			
			//get output parameters
			string strNode;
			string strResult;
			try{
				// The first node read must be the NORDEDOR root, otherwise 900000005 is returned
				// and no ref output changes.
				dtr.Reader.Read();			
				if(dtr.Reader.Name != "NORDEDOR")
				{
					retValue = 900000005;
					return retValue;
				}
				// The root attributes are checked by position, not by name lookup: RET must come
				// first (else 900000016), then MID (else 900000057), then STS (else 900000067). A
				// reply with these attributes in another order fails.
				dtr.Reader.MoveToFirstAttribute();
				if(dtr.Reader.Name != "RET")
				{
					retValue = 900000016;
					return retValue;
				}
				// A non-zero RET is returned as-is before MID and STS are read, so nMID and inMCR
				// stay as the caller passed them.
				retValue = Convert.ToInt32(dtr.Reader.Value);
				if(retValue != NordeDorError.ERR_SUCCESS)
					return retValue;
				
				dtr.Reader.MoveToNextAttribute();
				if(dtr.Reader.Name != "MID")
				{
					retValue = 900000057;
					return retValue;
				}
				nMID = Convert.ToInt32(dtr.Reader.Value);
				
				dtr.Reader.MoveToNextAttribute();
				if(dtr.Reader.Name != "STS")
				{
					retValue = 900000067;
					return retValue;
				}
				// Convert.ToBoolean accepts "True" or "False" in any letter case; other text
				// throws and leads to 900010014 after nMID has already been updated.
				inMCR = Convert.ToBoolean(dtr.Reader.Value);

				// Each Read moves to the next node after the root's attributes or after the
				// previously read markup. The loop stops at the first node not named OBJ, such as
				// the closing root tag.
				while(dtr.Reader.Read())
				{
					if(dtr.Reader.Name != "OBJ")
						break;
					
					while(dtr.Reader.MoveToNextAttribute())
					{
						strNode =  dtr.Reader.Name;
						switch(strNode)
						{
							case "MID":
								strResult = dtr.Reader.Value;
							break;
						}
					}
					// Read moves from OBJ's attributes to its first child. ReadOuterXml returns
					// that child's full markup and advances past it, so one child per OBJ is
					// queued. Items queued before a later exception stay in qIn.
					dtr.Reader.Read();
					strNode = dtr.Reader.ReadOuterXml();				
					//cargar
					qIn.Enqueue(strNode);
				}

			}
			catch(Exception e)
			{
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}

			return retValue;
		}
	
        /// <summary>
        /// Sends transaction 4528 for a file in a group and reads the CKS attribute of the reply's
        /// DAT element into nChunks. If the reply has no CKS, nChunks keeps the caller's value; a
        /// non-numeric CKS gives 900010014.
        /// </summary>
        public int MCRFileExist(int nInstID, System.Guid gMCRID, System.Guid gGroupID, System.Guid gFileID, ref int nChunks)
        {
			int retValue = NordeDorError.ERR_SUCCESS;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4528.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
								dtw.Writer.WriteAttributeString("GID", gGroupID.ToString());	
								dtw.Writer.WriteAttributeString("FID", gFileID.ToString());	
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

			string strIn="";
			// This SyncServerCall overload takes the integer 3 in place of a response-tag ref, and
			// the file and blocking-state calls below use it too.
			retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			//get output parameters
			string strNode;
			try{
				dtr.Reader.Read();			
				if(dtr.Reader.Name != "DAT")
				{
					retValue = 900000017;
					return retValue;
				}
				while(dtr.Reader.MoveToNextAttribute())
				{
					strNode =  dtr.Reader.Name;
					switch(strNode)
					{
						case "CKS":
							nChunks = Convert.ToInt32(dtr.Reader.Value);
						break;
					}
				}

			}
			catch(Exception e)
			{
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}

			return retValue;
		}

        /// <summary>
        /// Sends transaction 4529 with the file's metadata (name, destination, length, chunk count
        /// and length, hash, instruction). Only the return code of the reply is checked. The string
        /// values go in as attributes, so the writer escapes them.
        /// </summary>
        public int MCRSendFileStart(int nInstID, System.Guid gWhoID, System.Guid gNodeID, System.Guid gAuthToken, System.Guid gMCRID, System.Guid gGroupID, 
			System.Guid gFileID, string sFileName, string sFileDestLoc, int nChunkLen, int nTotalChunks, int nFileLength, int nInstruction, string sFileHash)
        {
			int retValue = NordeDorError.ERR_SUCCESS;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4529.ToString());	
							dtw.Writer.WriteStartElement("TRN");
							dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
							dtw.Writer.WriteAttributeString("NID", gNodeID.ToString());	
							dtw.Writer.WriteAttributeString("ATK", gAuthToken.ToString());
							dtw.Writer.WriteAttributeString("WHO", gWhoID.ToString());	
							dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
							dtw.Writer.WriteAttributeString("GID", gGroupID.ToString());	
							dtw.Writer.WriteAttributeString("FID", gFileID.ToString());	
							dtw.Writer.WriteAttributeString("FNM", sFileName);	
							dtw.Writer.WriteAttributeString("LEN", nFileLength.ToString());	
							dtw.Writer.WriteAttributeString("LOC", sFileDestLoc);	
							dtw.Writer.WriteAttributeString("CKS", nTotalChunks.ToString());
							dtw.Writer.WriteAttributeString("CKL", nChunkLen.ToString());	
							dtw.Writer.WriteAttributeString("HSH", sFileHash);	
							dtw.Writer.WriteAttributeString("IST", nInstruction.ToString());	
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			return retValue;
		}

        /// <summary>
        /// Sends transaction 4530 with one chunk's position and the overall completion percentage,
        /// followed by the chunk bytes. The whole fileData array is encoded no matter what
        /// nChunkLen says, and nChunkLen travels separately as CKL. There is no try block, so a
        /// null fileData throws to the caller at the Length read.
        /// </summary>
        public int MCRSendFileChunk(int nInstID, System.Guid gWho, System.Guid gNodeID, System.Guid gAuthToken, System.Guid gMCRID, System.Guid gGroupID, System.Guid gFileID, ref byte[] fileData, 
			int nChunk, int nChunkLen, int nTotalCompletionPercent)
        {
			int retValue = NordeDorError.ERR_SUCCESS;
	
			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4530.ToString());	
							dtw.Writer.WriteStartElement("TRN");
							dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
							dtw.Writer.WriteAttributeString("NID", gNodeID.ToString());	
							dtw.Writer.WriteAttributeString("WHO", gWho.ToString());	
							dtw.Writer.WriteAttributeString("ATK", gAuthToken.ToString());	
							dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
							dtw.Writer.WriteAttributeString("GID", gGroupID.ToString());	
							dtw.Writer.WriteAttributeString("FID", gFileID.ToString());	
							dtw.Writer.WriteAttributeString("CID", nChunk.ToString());	
							dtw.Writer.WriteAttributeString("CKL", nChunkLen.ToString());	
							dtw.Writer.WriteAttributeString("PCT", nTotalCompletionPercent.ToString());	
							
							// WriteBase64 closes the TRN start tag, so every attribute must be
							// written before it. Its output is the element's text content; for
							// example, 3 bytes become 4 base64 characters.
							dtw.Writer.WriteBase64(fileData, 0, fileData.Length);
							
							dtw.Writer.WriteEndElement();						
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
					
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			return retValue;
		}

        /// <summary>
        /// Sends transaction 4527 asking for chunk nChunk of nChunks and replaces fileData with a
        /// new array sized by the reply's LEN attribute. The array is then filled from the BIN
        /// element's base64 content.
        /// </summary>
        public int MCRGetFileChunk(int nInstID, System.Guid gMCRID, System.Guid gGroupID, System.Guid gFileID,
			ref byte[] fileData, int nChunk, int nChunks)
        {
			int retValue = NordeDorError.ERR_SUCCESS;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4527.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
								dtw.Writer.WriteAttributeString("GID", gGroupID.ToString());	
								dtw.Writer.WriteAttributeString("FID", gFileID.ToString());	
								dtw.Writer.WriteAttributeString("CID", nChunk.ToString());
								dtw.Writer.WriteAttributeString("CKS", nChunks.ToString());	
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
			
			try{
				
                // Stays 0 when BIN has no LEN attribute, in which case fileData becomes an empty
                // array and no bytes are decoded.
                int nChunkLen = 0;

				dtr.Reader.Read();			
				if(dtr.Reader.Name != "BIN")
				{
					retValue = 900000017;
					return retValue;
				}

				while(dtr.Reader.MoveToNextAttribute())
				{
					switch(dtr.Reader.Name)
					{
						case "LEN":
                            // For example, LEN="4096" allocates a 4096-byte array and asks
                            // ReadBase64 for up to 4096 decoded bytes.
                            nChunkLen = Convert.ToInt32(dtr.Reader.Value);
						break;
                        default:
                            break;
					}
				}

				// After the attribute loop the reader sits on the last attribute. MoveToContent
				// moves it back to the owning BIN element so its text content can be decoded.
				dtr.Reader.MoveToContent();
                fileData = new byte[nChunkLen];
                dtr.Reader.ReadBase64(fileData, 0, nChunkLen);
			}
			catch(Exception e)
			{
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}

			return retValue;
		}
	
        /// <summary>
        /// Sends transaction 4531 with one G element per group id inside a GS element, and returns
        /// only the server's return code. An empty list sends an empty GS, and a null list throws
        /// in the foreach before anything is sent.
        /// </summary>
        public int MCRDeleteFileGroup(System.Guid gNodeId, System.Guid gMCRID, System.Collections.Generic.List<System.Guid> groupIds)
        {
			int retValue = NordeDorError.ERR_SUCCESS;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4531.ToString());	
							dtw.Writer.WriteStartElement("TRN");
							dtw.Writer.WriteAttributeString("NID", gNodeId.ToString());	
							dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());
								dtw.Writer.WriteStartElement("GS");
								foreach(Guid gId in groupIds)
								{
								    dtw.Writer.WriteStartElement("G");
								        dtw.Writer.WriteAttributeString("ID", gId.ToString());
								    dtw.Writer.WriteEndElement();
								}
								dtw.Writer.WriteEndElement();							
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
					dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();

            string strIn = "";
            retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
            if (retValue != NordeDorError.ERR_SUCCESS)
                return retValue;

            NordeDorTranReader dtr = new NordeDorTranReader(strIn);
            retValue = this.GetRetCode(ref dtr);
            if (retValue != NordeDorError.ERR_SUCCESS)
                return retValue;
            return retValue;
		}

        /// <summary>
        /// Sends transaction 5639 with one BDL element per requested chunk. It then matches each
        /// CHK element in the reply to a FileChunks entry of bundle by its FID, overwriting that
        /// entry's nBundleLen, nRetCode and ChunkData from the nested BIN element.
        /// </summary>
        public int MCRGetFileBundle(int nInstID, Guid gMCRID, ref FileBundle bundle)
        {
            int retValue = NordeDorError.ERR_SUCCESS;

            NordeDorTranWriter dtw = new NordeDorTranWriter();
            dtw.Writer.WriteStartElement("NORDEDOR");
            dtw.Writer.WriteAttributeString("REQ", "SRV");
            dtw.Writer.WriteStartElement("SRV");
            dtw.Writer.WriteAttributeString("TRN", 5639.ToString());
            dtw.Writer.WriteStartElement("TRN");
            dtw.Writer.WriteAttributeString("IID", nInstID.ToString());
            dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());

            // If RequestedChunks is empty, the TRN element carries only IID and MCR.
            foreach(FileChunks requestedChunks in bundle.RequestedChunks)
            {
                dtw.Writer.WriteStartElement("BDL");
                dtw.Writer.WriteAttributeString("GID", requestedChunks.gGroupID.ToString());
                dtw.Writer.WriteAttributeString("FID", requestedChunks.gFileID.ToString());
                dtw.Writer.WriteAttributeString("CID", requestedChunks.nChunk.ToString());
                dtw.Writer.WriteAttributeString("CKS", requestedChunks.nChunks.ToString());
                dtw.Writer.WriteAttributeString("LEN", requestedChunks.nBundleLen.ToString());
                dtw.Writer.WriteEndElement();
            }

            dtw.Writer.WriteEndElement();
            dtw.Writer.WriteEndElement();
            dtw.Writer.WriteEndElement();
            dtw.Writer.Flush();

            string strIn = "";
            retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
            if (retValue != NordeDorError.ERR_SUCCESS)
                return retValue;

            NordeDorTranReader dtr = new NordeDorTranReader(strIn);
            retValue = this.GetRetCode(ref dtr);
            if (retValue != NordeDorError.ERR_SUCCESS)
                return retValue;

            try
            {
                // The loop reads CHK elements one after another until it meets the closing
                // NORDEDOR. Any other name returns 900000017 and leaves the chunks already filled.
                dtr.Reader.MoveToContent();
                while (dtr.Reader.Read())
                {
                    if (dtr.Reader.Name == "NORDEDOR") break;  //end of chunk
                    if (dtr.Reader.Name != "CHK")
                    {
                        retValue = 900000017;
                        return retValue;
                    }

                    Guid gGroupID = System.Guid.Empty;
                    Guid gFileID = System.Guid.Empty;

                    while (dtr.Reader.MoveToNextAttribute())
                    {
                        switch (dtr.Reader.Name)
                        {
                            case "GID":
                                // new Guid throws on a malformed id string, which is caught below
                                // as 900010014. A CHK without FID keeps Guid.Empty for the lookup.
                                gGroupID = new Guid(dtr.Reader.Value);
                                break;
                            case "FID":
                                gFileID = new Guid(dtr.Reader.Value);
                                break;
                            default:
                                break;

                        }
                    }

                    // The lookup uses only the file id. An unknown id returns 900000017 and leaves
                    // the chunks filled by earlier iterations in place.
                    FileChunks fc = bundle.GetFileChunks(gFileID); //file we will be getting now
                    if (fc == null)
                    {
                        retValue = 900000017;
                        return retValue;
                    }

                    // BIN tag next
                    dtr.Reader.MoveToContent();
                    // MoveToContent returns from the last CHK attribute to the CHK element, and
                    // Read then moves to its first child, which must be BIN.
                    dtr.Reader.Read();

                    if (dtr.Reader.Name != "BIN")
                    {
                        retValue = 900000017;
                        return retValue;
                    }

                    while (dtr.Reader.MoveToNextAttribute())
                    {
                        switch (dtr.Reader.Name)
                        {
                            case "LEN":
                                // The reply's LEN replaces the length sent in the request and
                                // sizes ChunkData; for example, LEN="1024" gives a 1024-byte
                                // array.
                                fc.nBundleLen = Convert.ToInt32(dtr.Reader.Value);
                                break;
                            case "RET":
                                fc.nRetCode = Convert.ToInt32(dtr.Reader.Value);
                                break;
                            default:
                                break;
                        }
                    }

                    dtr.Reader.MoveToContent();
                    fc.ChunkData = new byte[fc.nBundleLen];
                    dtr.Reader.ReadBase64(fc.ChunkData, 0, (int)fc.nBundleLen);

                    // These two steps and the outer Read together move the reader past the BIN and
                    // CHK end tags, so the next iteration lands on the following CHK or on the
                    // closing NORDEDOR. Changing the reply layout would shift this count.
                    dtr.Reader.MoveToContent();

                    dtr.Reader.Read();
                }

            }
            catch (Exception e)
            {
                retValue = 900010014;
                Log.WriteError(retValue, e.Message);
            }

            return retValue;
        }
        
        /// <summary>
        /// Sends transaction 4510 and fills the ref outputs from the attributes of the reply's DAT
        /// element and from the named sibling elements that follow it. chat is set to -1 first, so
        /// -1 means the reply had no CHT element or failed before reaching it. Outputs the reply
        /// omits keep the caller's values.
        /// </summary>
        public int MCRGetState(System.Guid gWho, System.Guid gMCRID, int nInstID, ref int nAttnFlags, ref int nAppsRule, 
			ref string strAppsList, ref string strAttnMsg, ref int nUrlBFlag, ref string strUrlBList, 
			    ref string strGAppsList, ref string strGUrlsList, ref string strMonPoll, ref string strPollAnswer, 
				    ref string strFileTransfer, ref int nFileUploadPercent, ref int chat, ref bool nAero)
        {
            chat = -1;
			int retValue = NordeDorError.ERR_SUCCESS;
			string strResponseTag = "";
			int nCurrDepth = 0;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4510.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("WHO", gWho.ToString());	
								dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());
								dtw.Writer.WriteAttributeString("IID", nInstID.ToString());
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();
		
			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, ref strResponseTag);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
						
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			retValue = this.GetRetCode(ref dtr);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;			

			//get output parameters			
			try{
				dtr.Reader.Read();			
				if(dtr.Reader.Name != "DAT")
				{
					retValue = 900000017;
					return retValue;
				}
				while(dtr.Reader.MoveToNextAttribute())
				{
					switch(dtr.Reader.Name)
					{
                        case "FLG":
                            nAttnFlags = Convert.ToInt32(dtr.Reader.Value);
                            break;
                        case "APR":
                            nAppsRule = Convert.ToInt32(dtr.Reader.Value);
                            Log.WriteFormatted("MSGCLASS:", string.Format("MCRGetState set appsrule to {0}", nAppsRule));
                            break;
                        case "URF":
                            nUrlBFlag = Convert.ToInt32(dtr.Reader.Value);
                            break;
                        case "ATM":
                            strAttnMsg = dtr.Reader.Value;
                            break;
                        case "PAN":
                            strPollAnswer = dtr.Reader.Value;
                            break;
                        case "PCT":
                            nFileUploadPercent = Convert.ToInt32(dtr.Reader.Value);
                            break;
                        case "ARO":
                            nAero = Convert.ToBoolean(dtr.Reader.Value);
                            Log.WriteFormatted("TESTING TESTING",string.Format("setting nAero to {0}", nAero));
                            break;
                        default:
                            break;
					}					
				}

				//get start of context elemet.
				dtr.Reader.Read();
				// The depth of the first node after DAT is recorded. The loop then runs while the
				// reader stays at that depth, so it stops at the parent's closing tag, which sits
				// shallower, or at end of input.
				nCurrDepth = dtr.Reader.Depth;
										
				while(dtr.Reader.Depth == nCurrDepth && !dtr.Reader.EOF)
				{
					// Every branch calls ReadInnerXml, which moves past the current element, so
					// the loop advances even on unknown names. For example, APL followed by CHT
					// containing 3 and then the closing root sets strAppsList, sets chat to 3, and
					// stops.
					switch(dtr.Reader.Name)
					{
						case "APL":
							strAppsList = dtr.Reader.ReadInnerXml();
						    break;
							
                        case "URL":
							strUrlBList = dtr.Reader.ReadInnerXml();
						    break;

						case "GAPL":
							strGAppsList = dtr.Reader.ReadInnerXml();
						    break;

						case "GURL":
							strGUrlsList= dtr.Reader.ReadInnerXml();
							break;

						case "PLL":
							strMonPoll = dtr.Reader.ReadInnerXml();
							break;
                        case "CHT":
                            // int.Parse throws on non-numeric CHT content, which gives 900010014
                            // with the outputs read before it already set.
                            chat= int.Parse(dtr.Reader.ReadInnerXml());
                            break;
							
                        case "FTF":
                            strFileTransfer = dtr.Reader.ReadInnerXml();
                            break;

                        default:
                            dtr.Reader.ReadInnerXml();
					        break;
					}
					
				}
			}
			catch(Exception e)
			{
				retValue = 900010014;
				Log.WriteError(retValue, e.Message);
			}

			return retValue;
		}

        /// <summary>
        /// Sends transaction 4512 with the blocking rule and places strAppsList as raw content of
        /// an APL child element, so that string must be well-formed XML. Returns the server's
        /// return code without reading further data.
        /// </summary>
        public int MCRSetBlockingState(System.Guid gWho, System.Guid gNodeID, Guid gMCRID, System.Guid gAuthToken, int nInstID, 
			System.Guid gToWho, string strAppsName, int nAppsRule, string strAppsList)
        {
			int retValue = NordeDorError.ERR_SUCCESS;

			NordeDorTranWriter dtw = new NordeDorTranWriter();
			dtw.Writer.WriteStartElement("NORDEDOR");
				dtw.Writer.WriteAttributeString("REQ", "SRV");
					dtw.Writer.WriteStartElement("SRV");
						dtw.Writer.WriteAttributeString("TRN", 4512.ToString());	
							dtw.Writer.WriteStartElement("TRN");
								dtw.Writer.WriteAttributeString("WHO", gWho.ToString());	
                            dtw.Writer.WriteAttributeString("NID", gNodeID.ToString());	
							dtw.Writer.WriteAttributeString("MCR", gMCRID.ToString());	
							dtw.Writer.WriteAttributeString("ATK", gAuthToken.ToString());	
							dtw.Writer.WriteAttributeString("IID", nInstID.ToString());
							dtw.Writer.WriteAttributeString("TWH", gToWho.ToString());
							dtw.Writer.WriteAttributeString("APN", strAppsName);
							dtw.Writer.WriteAttributeString("APR", nAppsRule.ToString());
								dtw.Writer.WriteStartElement("APL");
									dtw.Writer.WriteRaw(strAppsList);
								dtw.Writer.WriteEndElement();								
							dtw.Writer.WriteEndElement();
						dtw.Writer.WriteEndElement();
			dtw.Writer.WriteEndElement();
			dtw.Writer.Flush();
		
			string strIn="";
			retValue = http.SyncServerCall(dtw.Out, ref strIn, 3);
			if(retValue!= NordeDorError.ERR_SUCCESS)
				return retValue;
						
			NordeDorTranReader dtr = new NordeDorTranReader(strIn);			
			return this.GetRetCode(ref dtr);
		}
	}//end of class
}//end of name space
