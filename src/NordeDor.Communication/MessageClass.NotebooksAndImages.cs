using System;
using System.Data;
using System.Data.SqlClient;

using System.Collections.Generic;

using System.Text;
using System.Runtime.InteropServices;
using NordeDor.Common;
namespace NordeDor.Communication
{
	/// <summary>
    /// This class represents the communication layer of the NordeDor Network 2006 Client.
    /// In conjunction with the TransportClass, which handles the transfer of information
    /// over the network, this class generates/consumes NordeDor
    /// Transaction XML documents.
	/// </summary>
	public partial class MessageClass
	{
        /// <summary>
        /// Checks if a notebook exists.
        /// </summary>
        /// <param name="gNodeID"> The Node that you wish to check.</param>
        /// <param name="gDClassID">The Class that the node resides in.</param>
        /// <param name="strNotebookName">The name of the notebook that you wish to know if it exists.</param>
        /// <param name="bExists">Whether the notebook exists.</param>
        /// <returns>0 for success, error code otherwise.</returns>
        public int DoesNotebookExist(System.Guid gNodeID, System.Guid gDClassID, string strNotebookName, ref bool bExists)
        {
            int retCode = 0;
            string strResponse = "";
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            // TRN carries the numeric value of the DataTransaction member. Renumbering that enum
            // changes what the server is asked to do.
            writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.NotebookExist).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            // GUIDs are written in the default hyphenated form of Guid.ToString.
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
            writer.Writer.WriteAttributeString("NBN", strNotebookName);
            writer.Writer.WriteEndElement();

            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();

            writer.Writer.Flush();
            string strXML = "";


            // Communicate w/ server
            retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            NordeDorTranReader reader = new NordeDorTranReader(strXML);
            retCode = GetRetCode(ref reader);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            try
            {
                reader.Reader.Read();
                // The first node after the status must be DAT. Anything else counts as malformed
                // even if the status was OK.
                if (reader.Reader.Name != "DAT")
                {
                    retCode = (int)StatusCode.MallformedXmlRecieved;
                    return retCode;
                }

                // Only EXS is read. Unknown attributes are ignored, and bExists keeps its incoming
                // value when EXS is absent.
                while (reader.Reader.MoveToNextAttribute())
                {
                    string strTag = reader.Reader.Name;

                    switch (strTag)
                    {
                        case "EXS":
                            // EXS arrives as an integer string. "0" maps to false and any other
                            // number to true. A non-numeric value throws and is reported as
                            // MallformedXmlException.
                            bExists = Convert.ToBoolean(Convert.ToInt32(reader.Reader.Value));
                            break;
                    };
                }

            }
            catch (Exception err)
            {
                retCode = (int)StatusCode.MallformedXmlException;
                Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                return retCode;
            }

            return retCode;
        }

        /// <summary>
        /// Checks if a notebook exists.
        /// </summary>
        /// <param name="gNodeID"> The Node that you wish to check.</param>
        /// <param name="gDClassID">The Class that the node resides in.</param>
        /// <param name="strNotebookName">The name of the notebook that you wish to know if it exists.</param>
        /// <param name="bExists">Whether the notebook exists.</param>
        /// <returns>0 for success, error code otherwise.</returns>
        public int DoesNotebookExistInClass(System.Guid gNodeID, System.Guid gDClassID, string strNotebookName, ref bool bExists)
        {
            int retCode = 0;
            string strResponse = "";
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.NotebookExistInClass).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
            writer.Writer.WriteAttributeString("NBN", strNotebookName);
            writer.Writer.WriteEndElement();

            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();

            writer.Writer.Flush();
            string strXML = "";


            // Communicate w/ server
            retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            NordeDorTranReader reader = new NordeDorTranReader(strXML);
            retCode = GetRetCode(ref reader);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            try
            {
                reader.Reader.Read();
                if (reader.Reader.Name != "DAT")
                {
                    retCode = (int)StatusCode.MallformedXmlRecieved;
                    return retCode;
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    string strTag = reader.Reader.Name;

                    switch (strTag)
                    {
                        case "EXS":
                            // This follows the same EXS rule as DoesNotebookExist. A value of 0 is
                            // false and any other integer is true.
                            bExists = Convert.ToBoolean(Convert.ToInt32(reader.Reader.Value));
                            break;
                    };
                }

            }
            catch (Exception err)
            {
                retCode = (int)StatusCode.MallformedXmlException;
                Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                return retCode;
            }

            return retCode;
        }

		/// <summary>
		/// Returns a list of Notebooks for a given class.
		/// </summary>
		/// <param name="gNodeID">The node that you are requesting from</param>
		/// <param name="gDClassID">The class that the node is acting upon</param>
		/// <param name="dsData">The DataTable containing the information</param>
		/// <returns>an error code</returns>
		public int GetNBList( System.Guid gNodeID, System.Guid gDClassID, ref System.Data.DataSet dsData )
		{
			int retCode = 0;
			string strResponse = "";
			NordeDorTranWriter writer = new NordeDorTranWriter();

			writer.Writer.WriteStartElement("NORDEDOR");
			writer.Writer.WriteAttributeString("REQ","SRV");
			writer.Writer.WriteStartElement("SRV");
			writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.NotebookList).ToString());

			//node header info
			writer.Writer.WriteStartElement("TRN");
			writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
			writer.Writer.WriteAttributeString("CID",gDClassID.ToString());
			writer.Writer.WriteEndElement();

			writer.Writer.WriteEndElement();
			writer.Writer.WriteEndElement();

			writer.Writer.Flush();
			string strXML = "";


			// Communicate w/ server
			retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
			if( retCode != (int) StatusCode.OK )
				return retCode;

			NordeDorTranReader reader = new NordeDorTranReader(strXML);
			retCode = GetRetCode(ref reader);
			if( retCode != (int) StatusCode.OK )
				return retCode;

			try
            {
				// After GetRetCode the next node is expected to be the payload. Read followed by
				// MoveToContent skips any whitespace or declarations before it.
				reader.Reader.Read();
                // The XML reader that this returns is positioned at the first element of the
                // stream inside of SRV.
                reader.Reader.MoveToContent();
                // ReadXml consumes the reader from the current element. Any schema or rows in the
                // response are merged into the caller's DataSet.
                dsData.ReadXml(reader.Reader);
			}
			catch ( Exception err )
			{
				retCode = (int) StatusCode.MallformedXmlException;
				Log.WriteFormatted( "Error: " + retCode.ToString(), err.Message );
				return retCode;
			}			

			return retCode;
		}

        /// <summary>
        /// Retrieves a Notebook
        /// </summary>
        /// <param name="gNodeID">The node that the notebook resides upon</param>
        /// <param name="gDClassID">The class that the notebook is a member of</param>
        /// <param name="strNoteBookName">The name of the notebook</param>
        /// <param name="share">Whether this is a shared notebook</param>
        /// <param name="version">an out parameter of the version of notebook retrieved</param>
        /// <param name="baNoteBook">The contents of the Notebook</param>
        /// <returns>an error code</returns>
        public int GetNoteBook( System.Guid gNodeID, System.Guid gDClassID, string strNoteBookName, bool share, ref string version, ref string baNoteBook )
        {
            int retCode = 0;
            string strResponse = "";

            // The server version number picks the download protocol. Below 5011600 the whole
            // notebook comes back in one response. From 5011600 up to but not including 5040100 it
            // is fetched in base64 chunks. From 5040100 on, the chunked request also carries the
            // share flag.
            if( ServerVersionNumber < 5011600)
            { 
                // Unchunked variant: the notebook comes back in a single response.
                NordeDorTranWriter writer = new NordeDorTranWriter();

                writer.Writer.WriteStartElement("NORDEDOR");
                writer.Writer.WriteAttributeString("REQ","SRV");
                writer.Writer.WriteStartElement("SRV");
                writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.NotebookGet).ToString());

                //node header info
                writer.Writer.WriteStartElement("TRN");
                writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
                writer.Writer.WriteAttributeString("CID",gDClassID.ToString());
                writer.Writer.WriteAttributeString("NBN", strNoteBookName);
                writer.Writer.WriteEndElement();

                writer.Writer.WriteEndElement();
                writer.Writer.WriteEndElement();

                writer.Writer.Flush();
                string strXML = "";


                // Communicate w/ server
                retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
                if( retCode != (int) StatusCode.OK )
                    return retCode;

                NordeDorTranReader reader = new NordeDorTranReader(strXML);
                retCode = GetRetCode(ref reader);
                if( retCode != (int) StatusCode.OK )
                    return retCode;

                int iLength = 0;

                try
                {
                    reader.Reader.Read();
                    if ( reader.Reader.Name != "BIN" )
                    {
                        retCode = (int) StatusCode.MallformedXmlRecieved;
                        return retCode;
                    }

                    while( reader.Reader.MoveToNextAttribute() )
                    {
                        string strTag = reader.Reader.Name;

                        switch( strTag )
                        {
                            case "VRS":
                                version = reader.Reader.Value;
                                break;
                            case "LEN":
                                iLength = Convert.ToInt32(reader.Reader.Value);
                                break;
                        };
                    }

                    // This returns from the attributes to the BIN element itself so its content
                    // can be read.
                    reader.Reader.MoveToElement();

                    // In the unchunked variant the notebook is taken as the raw inner XML of BIN,
                    // without base64 decoding. LEN is parsed but not used here.
                    baNoteBook = reader.Reader.ReadInnerXml();
                }
                catch ( Exception err )
                {
                    retCode = (int) StatusCode.MallformedXmlException;
                    Log.WriteFormatted( "Error: " + retCode.ToString(), err.Message );
                    return retCode;
                }
            }
            else if (ServerVersionNumber < 5040100)
            {
                // Chunked variant with base64-encoding only.
                StringBuilder sb = new StringBuilder();
                bool done = false;
                // Each request asks for up to 102400 units starting at reqOffset. RQO and RQL are
                // sent as decimal strings.
                int Len = 102400;
                string strString = string.Empty;
                int reqOffset = 0;

                while (!done)
                {
                    NordeDorTranWriter writer = new NordeDorTranWriter();

                    writer.Writer.WriteStartElement("NORDEDOR");
                    writer.Writer.WriteAttributeString("REQ", "SRV");
                    writer.Writer.WriteStartElement("SRV");
                    writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.NotebookGet_Description).ToString());

                    //node header info
                    writer.Writer.WriteStartElement("TRN");
                    writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
                    writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
                    writer.Writer.WriteAttributeString("NBN", strNoteBookName);
                    writer.Writer.WriteAttributeString("RQO", reqOffset.ToString());
                    writer.Writer.WriteAttributeString("RQL", Len.ToString());
                    writer.Writer.WriteEndElement();

                    writer.Writer.WriteEndElement();
                    writer.Writer.WriteEndElement();

                    writer.Writer.Flush();
                    string strXML = "";


                    // Communicate w/ server
                    retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
                    if (retCode != (int)StatusCode.OK)
                        return retCode;

                    NordeDorTranReader reader = new NordeDorTranReader(strXML);
                    retCode = GetRetCode(ref reader);
                    if (retCode != (int)StatusCode.OK)
                        return retCode;

                    int iLength = 0;

                    try
                    {
                        reader.Reader.Read();
                        if (reader.Reader.Name != "BIN")
                        {
                            retCode = (int)StatusCode.MallformedXmlRecieved;
                            return retCode;
                        }

                        while (reader.Reader.MoveToNextAttribute())
                        {
                            string strTag = reader.Reader.Name;

                            switch (strTag)
                            {
                                case "VRS":
                                    version = reader.Reader.Value;
                                    break;
                                case "LEN":
                                    iLength = Convert.ToInt32(reader.Reader.Value);
                                    break;
                            };
                        }

                        reader.Reader.MoveToElement();

                        // The buffer is sized from the LEN attribute. If LEN is absent, iLength
                        // stays 0 and nothing is read from the element.
                        byte[] buffer = new byte[iLength];
                        reader.Reader.ReadBase64(buffer, 0, iLength);

                        UTF8Encoding encoding = new UTF8Encoding();
                        // The chunk is decoded as UTF-8 before it is appended. The notebook is
                        // rebuilt as a string, not as bytes.
                        strString = encoding.GetString(buffer);
                        strString.TrimEnd();

                        sb.Append(strString);
                    }
                    catch (Exception err)
                    {
                        retCode = (int)StatusCode.MallformedXmlException;
                        Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                        return retCode;
                    }

                    // The loop stops on the first chunk whose decoded length is below Len. For
                    // example, a 250000-character notebook is fetched at offsets 0, 102400 and
                    // 204800, and the third chunk of 45600 characters ends the loop. A notebook
                    // that is an exact multiple of Len needs one more request that comes back
                    // short.
                    if (strString.Length < Len)
                    {
                        done = true;
                    }

                    if (!done)
                    {
                        // The offset advances by the requested length, not by the size actually
                        // received. The two are equal only while the server returns full chunks.
                        reqOffset += Len;
                    }
                    else
                    {
                        // The result is only assigned once the loop ends. An early return leaves
                        // the caller's string unchanged.
                        baNoteBook = sb.ToString();
                    }
                }
            }
            else
            {
                // Chunked variant with base64-encoding and the share flag.
                StringBuilder sb = new StringBuilder();
                bool done = false;
                int Len = 102400;
                string strString = string.Empty;
                int reqOffset = 0;

                while( !done )
                {
                    NordeDorTranWriter writer = new NordeDorTranWriter();

                    writer.Writer.WriteStartElement("NORDEDOR");
                    writer.Writer.WriteAttributeString("REQ","SRV");
                    writer.Writer.WriteStartElement("SRV");
                    writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.NotebookGet_Description).ToString());

                    //node header info
                    writer.Writer.WriteStartElement("TRN");
                    writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
                    writer.Writer.WriteAttributeString("CID",gDClassID.ToString());
                    writer.Writer.WriteAttributeString("NBN", strNoteBookName);
                    writer.Writer.WriteAttributeString("RQO", reqOffset.ToString());
                    writer.Writer.WriteAttributeString("RQL", Len.ToString());
                    // bool.ToString() writes "True" or "False", so the server receives those
                    // words, not 1 or 0.
                    writer.Writer.WriteAttributeString("SHR", share.ToString());
                    writer.Writer.WriteEndElement();

                    writer.Writer.WriteEndElement();
                    writer.Writer.WriteEndElement();

                    writer.Writer.Flush();
                    string strXML = "";


                    // Communicate w/ server
                    retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
                    if( retCode != (int) StatusCode.OK )
                        return retCode;

                    NordeDorTranReader reader = new NordeDorTranReader(strXML);
                    retCode = GetRetCode(ref reader);
                    if( retCode != (int) StatusCode.OK )
                        return retCode;

                    int iLength = 0;

                    try
                    {
                        reader.Reader.Read();
                        if ( reader.Reader.Name != "BIN" )
                        {
                            retCode = (int) StatusCode.MallformedXmlRecieved;
                            return retCode;
                        }

                        while( reader.Reader.MoveToNextAttribute() )
                        {
                            string strTag = reader.Reader.Name;

                            switch( strTag )
                            {
                                case "VRS":
                                    version = reader.Reader.Value;
                                    break;
                                case "LEN":
                                    iLength = Convert.ToInt32(reader.Reader.Value);
                                    break;
                            };
                        }

                        reader.Reader.MoveToElement();

                        byte[] buffer = new Byte[iLength];
                        reader.Reader.ReadBase64(buffer,0,iLength);
                        UTF8Encoding encoding = new UTF8Encoding();
                        strString = encoding.GetString(buffer);
                        strString.TrimEnd();

                        sb.Append(strString);
                    }
                    catch ( Exception err )
                    {
                        retCode = (int) StatusCode.MallformedXmlException;
                        Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                        return retCode;
                    }
					
                    if( strString.Length < Len )
                    {
                        done = true;
                    }

                    if( !done )
                    {
                        reqOffset += Len;
                    }
                    else
                    {
                        baNoteBook = sb.ToString();
                    }
				}
			}

			return retCode;						
		}

        #region NotebookWrite

        public int SaveNoteBook(System.Guid gNodeID, System.Guid gDClassID, string strNoteBookName, string strNoteBookData, int nType, List<System.Guid> imgList)
        {
            int retCode = 0;
            string strResponse = string.Empty;
            // A fresh GUID is made per call and sent as REF on every chunk. This lets the server
            // group the chunks of one save. Two saves of the same notebook never share a REF.
            System.Guid strSaveGuid = System.Guid.NewGuid();

            int bufferSize = 102400;

            NordeDorTranReader reader;
            byte[] bytes = null;

            try
            {
                Encoding encoding;

                // Servers below 5021500 get ASCII bytes and an ENC attribute on every chunk. Newer
                // servers get UTF-8 and no ENC attribute. The encoding must match the one used for
                // LEN, or LEN will not agree with the base64 payload.
                if (ServerVersionNumber < 5021500)
                {
                    encoding = new ASCIIEncoding();
                }
                else
                {
                    encoding = new UTF8Encoding();
                }

                // sizeInBytes is only used when everything fits in one message. Multi-message
                // uploads measure each chunk separately.
                int sizeInBytes = encoding.GetByteCount(strNoteBookData);
                // The chunk count is based on characters, not bytes. It is always at least one, so
                // an empty notebook still sends one message with an empty DAT. For example, 250000
                // characters with a 102400 buffer gives 250000 / 102400 + 1 = 3 messages. An exact
                // multiple such as 204800 also gives 3, and the last chunk then holds no
                // characters.
                int iNumMessages = (strNoteBookData.Length / bufferSize) + 1; //this gives us how many messages we are sending to the server
                
                for (int i = 0; i < iNumMessages; ++i)
                {
                    NordeDorTranWriter writer = new NordeDorTranWriter();
         
                    int messageLength = 0;
                    //this gives us the position of the string to start our chunk
                    int offset = i * bufferSize;
                    if(iNumMessages == 1)
                    {
                        // With a single message the byte count of the whole string is used. Under
                        // UTF-8 this can exceed the character count whenever the text holds
                        // multi-byte characters.
                        messageLength = sizeInBytes;
                    }
                    //if the remainding message is longer than the buffer size
                    else if ((strNoteBookData.Length - offset) > bufferSize)
                    {
                        // LEN counts encoded bytes, while the offset and the chunk boundaries
                        // count characters. The server therefore sees byte lengths that can differ
                        // between chunks even when each chunk holds 102400 characters.
                        messageLength = encoding.GetByteCount(strNoteBookData.Substring(offset, bufferSize));
                    }
                    //otherwise just get all of the rest of the message
                    else
                    {
                        messageLength = encoding.GetByteCount(strNoteBookData.Substring(offset));
                    }

                    writer.Writer.WriteStartElement("NORDEDOR");
                    writer.Writer.WriteAttributeString("REQ", "SRV");
                    writer.Writer.WriteStartElement("SRV");
                    writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.NotebookPut_Description).ToString());
                    //node header info
                    writer.Writer.WriteStartElement("TRN");
                    writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
                    writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
                    writer.Writer.WriteAttributeString("NBN", strNoteBookName);
                    //this ensures that the chunks being sent in belong together
                    writer.Writer.WriteAttributeString("REF", strSaveGuid.ToString());
                    //the type we are saving
                    writer.Writer.WriteAttributeString("NBT", nType.ToString());
                    //the version, in this case something along the lines of 5.1.1.0, since we can tell by the server version how we should be saving it this isn't needed and is kept for debugging
                    writer.Writer.WriteAttributeString("VRS", settings.Version);
                    //the length of the messeage in bytes
                    writer.Writer.WriteAttributeString("LEN", messageLength.ToString());
                    //the place in the string where this chunk should end up
                    writer.Writer.WriteAttributeString("NUM", (i + 1).ToString());
                    //how many overall chuncks we have
                    writer.Writer.WriteAttributeString("TOT", iNumMessages.ToString());

                    // This repeats the chunk selection used for messageLength, so the bytes sent
                    // always match the LEN already written. Changing one branch without the other
                    // breaks that agreement.
                    if(iNumMessages == 1)
                    {
                        bytes = encoding.GetBytes(strNoteBookData);
                    }
                    //if the remainding message is longer than the buffer size
                    else if ((strNoteBookData.Length - (i*bufferSize)) > bufferSize)
                    {
                        bytes = encoding.GetBytes(strNoteBookData.Substring(offset, bufferSize));
                    }
                    //otherwise just get all of the rest of the message
                    else
                    {
                        bytes = encoding.GetBytes(strNoteBookData.Substring(offset));
                    }

                    if (ServerVersionNumber < 5021500)
                    {
                        // ENC has to be written before the DAT child element is started, because
                        // attributes can only be added while the TRN start tag is still open.
                        writer.Writer.WriteAttributeString("ENC", true.ToString());
                    }

                    // Notebook contents
                    writer.Writer.WriteStartElement("DAT");
                    writer.Writer.WriteBase64(bytes, 0, bytes.Length);
                    writer.Writer.WriteEndElement();
                    bytes = null;
                    // End GPNBC contents

                    // attachments
                    writer.Writer.WriteStartElement("LST");
                    // The attachment list is filled only on the last chunk. Earlier chunks still
                    // carry an empty LST element. A null imgList also produces an empty LST.
                    if (iNumMessages == (i + 1) && imgList != null)
                    {
                        // This patch makes publishing and archival of notebooks
                        // leaner. The old list of attachments composed of URLs
                        // will still be passed.
                        foreach (System.Guid gID in imgList)
                        {
                            writer.Writer.WriteStartElement("IMG");
                            writer.Writer.WriteAttributeString("ID", gID.ToString());
                            writer.Writer.WriteEndElement();
                        }
                    }
                    writer.Writer.WriteEndElement();
                    // end attachments
                    writer.Writer.WriteEndElement();

                    writer.Writer.WriteEndElement();
                    writer.Writer.WriteEndElement();

                    writer.Writer.Flush();

                    // Communicate w/ server
                    retCode = http.SyncServerCall(writer.Out, ref strResponse, 3);
                    if (retCode != (int)StatusCode.OK)
                        return retCode;

                    reader = null;
                    reader = new NordeDorTranReader(strResponse);

                    retCode = GetRetCode(ref reader);
                    if (retCode != (int)StatusCode.OK)
                        return retCode;
                    //fire off the NBSaveMsg event, to notify those interested how many messages we have already sent and how many more we have to send
                    NordeDor.Common.NBSaveMsgEventArgs args = new NordeDor.Common.NBSaveMsgEventArgs(i + 1, iNumMessages);
                    // The progress event fires only after the server has acknowledged chunk i + 1
                    // of iNumMessages. For example, it reports 1 of 3, then 2 of 3, then 3 of 3.
                    OnNBSaveMsg(args);
                }
                reader = null;
            }
            catch (Exception err)
            {
                // Exceptions here are logged and not rethrown. The method then returns
                // MallformedXmlException.
                Log.WriteException(err);
                retCode = (int)StatusCode.MallformedXmlException;
            }

            return retCode;
        }

        public int SaveAMNoteBook(System.Guid gNodeID, System.Guid gDClassID, string nbUser, string strNoteBookName, string baNoteBook, int nType, List<System.Guid> imgList)
        {
            int retCode = 0;
            string strResponse = "";

            List<string> chunks = null;
            int iNumMessages = 0;

            System.Guid sessionRef = System.Guid.NewGuid();
            int bufferSize = MAX_UPLOAD_CHUNK_SIZE;

            Encoding encoding;
            if (ServerVersionNumber < 5021500)
            {
                encoding = new ASCIIEncoding();
            }
            else
            {
                encoding = new UTF8Encoding();
            }

            // Determine the number of messages
            // that will be needed to transfer the file.
            iNumMessages = (baNoteBook.Length / bufferSize) + 1; //this gives us how many messages we are sending to the server

            // All chunks are cut up front, so the second loop only encodes and sends them, indexed
            // by position.
            chunks = new List<string>(iNumMessages);

            for (int i = 0; i < iNumMessages; ++i)
            {
                if (iNumMessages == 1)
                {
                    chunks.Add(baNoteBook);
                }
                //if the remainding message is longer than the buffer size
                else if ((baNoteBook.Length - (i * bufferSize)) > bufferSize)
                {
                    chunks.Add(baNoteBook.Substring((i * bufferSize), bufferSize));
                }
                //otherwise just get all of the rest of the message
                else
                {
                    chunks.Add(baNoteBook.Substring(i * bufferSize));
                }
            }

            byte[] bytes = null;
            NordeDorTranReader ptReader;
            for (int i = 0; i < iNumMessages; ++i)
            {
                NordeDorTranWriter writer = new NordeDorTranWriter();

                writer.Writer.WriteStartElement("NORDEDOR");
                writer.Writer.WriteAttributeString("REQ","SRV");
                writer.Writer.WriteStartElement("SRV");
                writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.TutorAMPut_Description).ToString());

                //node header info
                writer.Writer.WriteStartElement("TRN");
                writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
                writer.Writer.WriteAttributeString("CID", gDClassID.ToString());
                writer.Writer.WriteAttributeString("UID", nbUser);
                writer.Writer.WriteAttributeString("NBN", strNoteBookName);
                //this ensures that the chunks being sent in belong together
                writer.Writer.WriteAttributeString("REF", sessionRef.ToString());
                //the type we are saving
                writer.Writer.WriteAttributeString("NBT", nType.ToString());
                //the version, in this case something along the lines of 6.0.0.0, since we can tell by the server version how we should be saving it this isn't needed and is kept for debugging
                writer.Writer.WriteAttributeString("VRS", settings.Version);
                //the length of the messeage in bytes
                writer.Writer.WriteAttributeString("LEN", encoding.GetByteCount(chunks[i]).ToString());
                //the place in the string where this chunk should end up
                writer.Writer.WriteAttributeString("NUM", (i + 1).ToString());
                //how many overall chuncks we have
                writer.Writer.WriteAttributeString("TOT", iNumMessages.ToString());
                //the content itself
                bytes = encoding.GetBytes(chunks[i]);

                if (ServerVersionNumber < 5021500)
                {
                    writer.Writer.WriteAttributeString("ENC", true.ToString());
                }

                // Notebook contents
                writer.Writer.WriteStartElement("DAT");
                writer.Writer.WriteBase64(bytes, 0, bytes.Length);
                writer.Writer.WriteEndElement();
                bytes = null;
                // End GPNBC contents

                // attachments
                writer.Writer.WriteStartElement("LST");
                // As in SaveNoteBook, attachments travel only with the final chunk, and a null
                // imgList leaves LST empty.
                if (iNumMessages == (i + 1) && imgList != null)
                {
                    foreach (System.Guid gID in imgList)
                    {
                        writer.Writer.WriteStartElement("IMG");
                        writer.Writer.WriteAttributeString("ID", gID.ToString());
                        writer.Writer.WriteEndElement();
                    }
                }
                writer.Writer.WriteEndElement();
                // end attachments
                writer.Writer.WriteEndElement();

                writer.Writer.WriteEndElement();
                writer.Writer.WriteEndElement();

                writer.Writer.Flush();
                string strXML = "";

                // Communicate w/ server
                retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
                if (retCode != (int)StatusCode.OK)
                    return retCode;

                ptReader = null;
                ptReader = new NordeDorTranReader(strXML);

                retCode = GetRetCode(ref ptReader);
                if (retCode != (int)StatusCode.OK)
                    return retCode;

            }
            ptReader = null;
            return retCode;
        }

        #endregion

        /// <summary>
        /// Returns the information about a class
        /// </summary>
        /// <param name="gNodeID">The node that you are requesting from</param>
        /// <param name="gClassID">The class Id</param>
        /// <param name="dsData">The DataSet receiving the class information</param>
        /// <returns>an error code</returns>
        public int GetClassInfo( System.Guid gNodeID, System.Guid gClassID, ref System.Data.DataSet dsData )
        {
            int retCode = 0;
            string strResponse = "";
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ","SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.ClassInfo).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
            writer.Writer.WriteAttributeString("CID",gClassID.ToString());
            writer.Writer.WriteEndElement();

            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();

            writer.Writer.Flush();
            string strXML = "";


            // Communicate w/ server
            retCode = http.SyncServerCall(writer.Out, ref strXML, ref strResponse);
            if( retCode != (int) StatusCode.OK )
                return retCode;

            NordeDorTranReader reader = new NordeDorTranReader(strXML);
            retCode = GetRetCode(ref reader);
            if( retCode != (int) StatusCode.OK )
                return retCode;

            try
            {
                reader.Reader.Read();
                reader.Reader.MoveToContent();
                dsData.ReadXml(reader.Reader);
            }
            catch ( Exception err )
            {
                retCode = (int) StatusCode.MallformedXmlException;
                Log.WriteFormatted( "Error: " + retCode.ToString(), err.Message );
                return retCode;
            }			

            return retCode;
        }

        /// <summary>
        /// Checks if an image exists on the server.
        /// </summary>
        /// <param name="nodeID">The Node to check.</param>
        /// <param name="imageID">The guid of the image.</param>
        /// <param name="exists">Does the Node Exist(out param)</param>
        /// <returns>An error code, or OK if successful.</returns>
        public int DoesImageExist(System.Guid nodeID, System.Guid imageID, ref bool exists)
        {
            int retCode = 0;

            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.ImageExists).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("DID", imageID.ToString());
            writer.Writer.WriteEndElement();

            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();

            writer.Writer.Flush();
            string strXML = "";

            // Communicate w/ server
            retCode = http.SyncServerCall(writer.Out, ref strXML, 3);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            NordeDorTranReader reader = new NordeDorTranReader(strXML);
            retCode = GetRetCode(ref reader);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            try
            {
                reader.Reader.Read();
                if (reader.Reader.Name != "DAT")
                {
                    retCode = (int)StatusCode.MallformedXmlRecieved;
                    return retCode;
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    string strTag = reader.Reader.Name;

                    switch (strTag)
                    {
                        case "EXS":
                            exists = Convert.ToBoolean(Convert.ToInt32(reader.Reader.Value));
                            break;
                    };
                }

            }
            catch (Exception err)
            {
                retCode = (int)StatusCode.MallformedXmlException;
                Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                return retCode;
            }

            return retCode;

        
        }

        /// <summary>
        /// Checks if an image exists on the server
        /// </summary>
        /// <param name="nodeID">the node to check</param>
        /// <param name="checkSum">the over all checksum</param>
        /// <param name="height">the height of the image</param>
        /// <param name="width">the width of the image</param>
        /// <param name="size">how large the image is</param>
        /// <param name="imageid">out param of what the image's guid is</param>
        /// <param name="exists">if the image already exists</param>
        /// <returns>an error code indicating success or not</returns>
        public int DoesImageExist(System.Guid nodeID, int checkSum, int height, int width, int size, ref System.Guid imageid, ref bool exists)
        {
            int retCode = 0;
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ", "SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN", ((int)DataTransaction.ImageExistsByChecksum).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", nodeID.ToString());
            writer.Writer.WriteAttributeString("CHK", checkSum.ToString());
            writer.Writer.WriteAttributeString("HEI", height.ToString());
            writer.Writer.WriteAttributeString("WID", width.ToString());
            writer.Writer.WriteAttributeString("LEN", size.ToString());
            writer.Writer.WriteEndElement();

            writer.Writer.WriteEndElement();
            writer.Writer.WriteEndElement();

            writer.Writer.Flush();
            string strXML = "";

            // Communicate w/ server
            retCode = http.SyncServerCall(writer.Out, ref strXML, 3);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            NordeDorTranReader reader = new NordeDorTranReader(strXML);
            retCode = GetRetCode(ref reader);
            if (retCode != (int)StatusCode.OK)
                return retCode;

            try
            {
                reader.Reader.Read();
                if (reader.Reader.Name != "DAT")
                {
                    retCode = (int)StatusCode.MallformedXmlRecieved;
                    return retCode;
                }

                while (reader.Reader.MoveToNextAttribute())
                {
                    string strTag = reader.Reader.Name;

                    switch (strTag)
                    {
                        case "EXS":
                            exists = Convert.ToBoolean(Convert.ToInt32(reader.Reader.Value));
                            break;
                        case "DID":
                            // DID must parse as a GUID, or the call fails with
                            // MallformedXmlException. When DID is absent, imageid keeps the
                            // caller's value.
                            imageid = new Guid(reader.Reader.Value);
                            break;
                    };
                }

            }
            catch (Exception err)
            {
                retCode = (int)StatusCode.MallformedXmlException;
                Log.WriteFormatted("Error: " + retCode.ToString(), err.Message);
                return retCode;
            }

            return retCode;
        }

		/// <summary>
		/// Gather information about an image on the server.
		/// </summary>
		/// <param name="gNodeID">The node that the image exists upon</param>
		/// <param name="gImageID">The image's GUID</param>
		/// <param name="baImage">the contents of the image</param>
		/// <returns>an error code</returns>
		public int GetImage( System.Guid gNodeID, System.Guid gImageID, ref byte[] baImage )
		{
			int retCode = 0;			
			NordeDorTranWriter writer = new NordeDorTranWriter();

			writer.Writer.WriteStartElement("NORDEDOR");
			writer.Writer.WriteAttributeString("REQ","SRV");
			writer.Writer.WriteStartElement("SRV");
			writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.ImageGet).ToString());

			//node header info
			writer.Writer.WriteStartElement("TRN");
			writer.Writer.WriteAttributeString("NID",gNodeID.ToString());
			writer.Writer.WriteAttributeString("DID", gImageID.ToString() );
			writer.Writer.WriteEndElement();

			writer.Writer.WriteEndElement();
			writer.Writer.WriteEndElement();

			writer.Writer.Flush();
			string strXML = "";

			// Communicate w/ server
			retCode = http.SyncServerCall(writer.Out, ref strXML, 3, 120000);
			if( retCode != (int) StatusCode.OK )
				return retCode;
	
			NordeDorTranReader reader = new NordeDorTranReader(strXML);
			retCode = GetRetCode(ref reader);
			if( retCode != (int) StatusCode.OK )
				return retCode;

			int iLength = 0;
	
			try
				{
				reader.Reader.Read();
				if ( reader.Reader.Name != "BIN" )
				{
					retCode = (int) StatusCode.MallformedXmlRecieved;
					return retCode;
				}

                while( reader.Reader.MoveToNextAttribute() )
				{
					string strTag = reader.Reader.Name;

					switch( strTag )
					{
						case "LEN":
							iLength = Convert.ToInt32(reader.Reader.Value);
							break;
					};
				}

				// MoveToContent positions the reader back on BIN before it reads the base64 body.
				reader.Reader.MoveToContent();

				// The array is replaced even when LEN is missing, and it is then zero-length. The
				// caller's previous array reference is lost only after the response passed the BIN
				// check.
				baImage = new Byte[iLength];
				reader.Reader.ReadBase64(baImage,0,iLength);
			}
			catch ( Exception err )
			{
				retCode = (int) StatusCode.MallformedXmlException;
				Log.WriteFormatted( "Error: " + retCode.ToString(), err.Message );
				return retCode;
			}

			return retCode;
		}

        /// <summary>
        /// save the image.
        /// </summary>
        /// <param name="nodeID">The node </param>
        /// <param name="imgData">the image contents</param>
        /// <param name="checkSum">the overall checksum of the image</param>
        /// <param name="height">the height of the image</param>
        /// <param name="width">the width of the image</param>
        /// <param name="imgID">the image's guid</param>
        /// <returns>an error code</returns>
        public int SaveImage(System.Guid nodeID, byte[] imgData, int checkSum, int height, int width, Guid imgID)
        {
            // Choose the save image implementation by server version number.
            if (ServerVersionNumber >= 4010300)
            {
                return SaveImage41(nodeID, imgData, checkSum, height, width, imgID);
            }
            return SaveImage40(nodeID, imgData, checkSum, height, width, imgID);
        }


        /// <summary>
        /// Save the image using the de-compressed format.
        /// </summary>
        /// <param name="gNodeID">the node that the image is saved upon</param>
        /// <param name="imgData">the data containing the image contents</param>
        /// <param name="checkSum">the overall checksum of the array</param>
        /// <param name="height">the height of the image</param>
        /// <param name="width">the width of the image</param>
        /// <param name="imgID">the image's guid</param>
        /// <returns>an error code</returns>
        private int SaveImage40(System.Guid gNodeID, byte[] imgData, int checkSum, int height, int width, System.Guid imgID)
        {
            int retCode = 0;
            NordeDorTranWriter writer = new NordeDorTranWriter();

            writer.Writer.WriteStartElement("NORDEDOR");
            writer.Writer.WriteAttributeString("REQ","SRV");
            writer.Writer.WriteStartElement("SRV");
            writer.Writer.WriteAttributeString("TRN",((int)DataTransaction.ImageSaveOne).ToString());

            //node header info
            writer.Writer.WriteStartElement("TRN");
            writer.Writer.WriteAttributeString("NID", gNodeID.ToString());
            writer.Writer.WriteAttributeString("DID", imgID.ToString() );
            writer.Writer.WriteAttributeString("CHK",checkSum.ToString());
            writer.Writer.WriteAttributeString("HEI", height.ToString());
            writer.Writer.WriteAttributeString("WID", width.ToString());
            // LEN is the raw byte count of imgData before base64 encoding. For example, 3000 bytes
            // become 4000 base64 characters, but LEN is still 3000.
            writer.Writer.WriteAttributeString("LEN", imgData.Length.ToString() );
			// In this format the base64 image is the text content of TRN itself, not of a DAT
			// child. For that reason it is written after every attribute.
			writer.Writer.WriteBase64(imgData,0,imgData.Length);
			writer.Writer.WriteEndElement();

			writer.Writer.WriteEndElement();
			writer.Writer.WriteEndElement();
            
			writer.Writer.Flush();
			string strXML = "";

			// Communicate w/ server
			retCode = http.SyncServerCall(writer.Out, ref strXML, 3);
			if( retCode != (int) StatusCode.OK )
				return retCode;
	
			NordeDorTranReader reader = new NordeDorTranReader(strXML);
			// Only the status is checked, and no payload is read from the reply.
			retCode = GetRetCode(ref reader);			
			return retCode;					
		}
    }
}
