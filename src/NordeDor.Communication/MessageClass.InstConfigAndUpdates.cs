/*
 * Builds small XML transaction requests, sends each one synchronously through http.SyncServerCall,
 * and reads the server's reply into ref or out parameters. Each public method writes the request,
 * flushes the writer and takes dto.Out as the body to send. A non-zero transport code is returned
 * as is. Otherwise GetRetCode reads the reply root, and the caller then reads the next node, which
 * should be DAT, and copies the attributes it knows. The order matters because GetRetCode and the
 * caller share one reader and its position.
 */
using System;
using NordeDor.Common;

namespace NordeDor.Communication
{
	public partial class MessageClass
	{
		/// <summary>
		/// Every request built below has the same three levels: a NORDEDOR root whose REQ names the
		/// second element, that element carrying the transaction number in TRN, and a TRN child
		/// carrying the arguments.
		/// </summary>
		private const int TRN_GET_PARTICIPANT_INFO			= 6102;	//Having DCID and NID get the transaction information
		private const int TRN_GET_INSTRUCTOR_URL			= 6104;	//Asking for the instructor URL
		/// <summary>
		/// Used by FlaTestInterop, the only request here that is sent under a FLA element instead
		/// of SRV.
		/// </summary>
		private const int TRT_INTEROP_CHALLENGE				= 6100;	//Send a challenge to the server
		/// <summary>
		/// Sent by MediaLateStart, which reads only the return code from the reply.
		/// </summary>
		private const int TRN_REPORT_ATTENDANCE				= 6106;
        /// <summary>
        /// Used by FlaGetInstConfig, which reads the host URL from an FMS attribute in the reply.
        /// </summary>
        private const int TRN_SRV_GET_INSTRUCTOR_INFO_BY_UID= 7001;
		/// <summary>
		/// Used by GetUpdateVersion, the only request here whose TRN arguments are strings rather
		/// than GUIDs.
		/// </summary>
		private const int TRN_SRV_GET_UPDATE_VERSION		= 8000;	//Return the current update version

        /// <summary>
        /// With a node's GUID returns an event ID.
        /// </summary>
        /// <param name="gNodeID">Node's GUID</param>
        /// <param name="gDClassID">DClass ID of Yourself</param>
        /// <param name="sEventID">Return event ID.</param>
        /// <returns></returns>
        public int INTgetParticipantInfo( Guid gNodeID, Guid gDClassID, ref String sEventID)
        {
            // nRetCode stays 0 on success. If the reply has no EID attribute, sEventID keeps the
            // value the caller passed in.
            int         nRetCode    = 0;
            String      sOut        = String.Empty;
            String      sIn         = String.Empty;
            NordeDorTranWriter dto    = new NordeDorTranWriter();

            // For example, this writes <NORDEDOR REQ="SRV"><SRV TRN="6102"><TRN NID="..."
            // CID="..."/></SRV></NORDEDOR>, with REQ naming the element written next.
            dto.Writer.WriteStartElement("NORDEDOR");
            dto.Writer.WriteAttributeString("REQ", "SRV");

            dto.Writer.WriteStartElement("SRV");
            dto.Writer.WriteAttributeString("TRN", Convert.ToString(TRN_GET_PARTICIPANT_INFO));

            // First node information element.
            dto.Writer.WriteStartElement("TRN");
            // Guid.ToString() with no format gives the 36-character hyphenated form, such as
            // 00000000-0000-0000-0000-000000000000.
            dto.Writer.WriteAttributeString("NID", gNodeID.ToString());
            dto.Writer.WriteAttributeString("CID", gDClassID.ToString());
            // The three end calls close TRN, SRV and NORDEDOR in that order. Because TRN has no
            // content, it is written as a self-closing element.
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            // The flush pushes buffered XML through to the writer's output, so it is complete
            // before dto.Out is read.
            dto.Writer.Flush();

            sOut = dto.Out;

            string nmsg = "";

            // A transport failure returns its code at once, and the reply is never parsed. sIn is
            // only read after this call returns 0.
            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            // The reply is parsed in order: GetRetCode consumes the NORDEDOR root and its RET and
            // MSG attributes, and the next Read() must then land on a DAT element.
            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            // The reader is passed by ref and left positioned after the root's attributes. A
            // non-zero RET from the server ends the method before DAT is looked for.
            if (0 != (nRetCode = GetRetCode(ref dti)))
            {
                return nRetCode;
            }

            try
            {
                dti.Reader.Read();

                // 900000017 means the node after the root is not DAT. This covers a reply whose
                // root has no child.
                if (dti.Reader.Name != "DAT")
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }

                // Each attribute on DAT is visited. Names other than EID are skipped, so the
                // attribute order in the reply does not matter.
                while ( dti.Reader.MoveToNextAttribute() )
                {
                    switch (dti.Reader.Name)
                    {
                        case "EID":
                            sEventID = dti.Reader.Value;
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                // Any exception while reading, such as malformed XML, is turned into 900010014 and
                // logged. sEventID may already have been set by then.
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode, e.Message);
            }

            return nRetCode;
        }

        /// <summary>
        /// Asks the server for the instructor's host and participant URLs.
        /// </summary>
        /// <param name="gNodeID">Node GUID</param>
        /// <param name="sHostUrl">Returns the instructor URL.</param>
        /// <param name="sParticipantUrl">Returns the participant URL.</param>
        /// <returns></returns>
        public int INTGetInstConfig(Guid gNodeID, ref String sHostUrl, ref String sParticipantUrl)
        {
            // Either URL keeps the value the caller passed in if its attribute, PURL or HURL, is
            // missing from DAT.
            int         nRetCode    = 0;
            String      sOut        = String.Empty;
            String      sIn         = String.Empty;
            NordeDorTranWriter dto    = new NordeDorTranWriter();

            dto.Writer.WriteStartElement("NORDEDOR");
            dto.Writer.WriteAttributeString("REQ", "SRV");

            dto.Writer.WriteStartElement("SRV");
            dto.Writer.WriteAttributeString("TRN", Convert.ToString( TRN_GET_INSTRUCTOR_URL));

            // First node information element.
            dto.Writer.WriteStartElement("TRN");
            dto.Writer.WriteAttributeString("NID", gNodeID.ToString());
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.Flush();

            sOut = dto.Out;


            string nmsg = "";
            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            if (0 != (nRetCode = GetRetCode(ref dti)))
            {
                return nRetCode;
            }

            try
            {
                dti.Reader.Read();

                if (dti.Reader.Name != "DAT")
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }

                while (dti.Reader.MoveToNextAttribute())
                {
                    switch (dti.Reader.Name)
                    {
                        // PURL and HURL can appear in either order, because each attribute is
                        // matched by name.
                        case "PURL":
                            {
                                sParticipantUrl = dti.Reader.Value;
                                break;
                            }
                        case "HURL":
                            {
                                sHostUrl = dti.Reader.Value;
                                break;
                            }
                    }
                }
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode, e.Message);
            }

            return nRetCode;
        }
        /// <summary>
        /// Sends a GUID as an interop challenge and returns the GUID the server answers with.
        /// </summary>
        /// <param name="gNodeID">GUID value</param>
        /// <param name="gRetNodeID">Returns value</param>
        /// <returns></returns>
        public int FlaTestInterop(Guid gNodeID, ref Guid gRetNodeID)
        {
            int         nRetCode    = 0;
            String      sOut        = String.Empty;
            String      sIn         = String.Empty;
            NordeDorTranWriter dto    = new NordeDorTranWriter();

            dto.Writer.WriteStartElement("NORDEDOR");
            // This request uses FLA instead of SRV. The second element is also named FLA, so that
            // it matches the value of REQ.
            dto.Writer.WriteAttributeString("REQ", "FLA");

            dto.Writer.WriteStartElement("FLA");
            dto.Writer.WriteAttributeString("TRN", Convert.ToString(TRT_INTEROP_CHALLENGE));

            // First node information element.
            dto.Writer.WriteStartElement("TRN");
            // The GUID is sent as the challenge, and the NID read back from DAT is returned in
            // gRetNodeID.
            dto.Writer.WriteAttributeString("NID", gNodeID.ToString());
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.Flush();

            sOut = dto.Out;

            string nmsg = "";

            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            if (0 != (nRetCode = GetRetCode(ref dti)))
            {
                return nRetCode;
            }
            try
            {
                dti.Reader.Read();

                if (dti.Reader.Name != "DAT")
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }

                while (dti.Reader.MoveToNextAttribute())
                {
                    switch (dti.Reader.Name)
                    {
                        case "NID":
                            // The Guid constructor throws on text that is not a GUID. The catch
                            // below turns that into 900010014, and gRetNodeID is left as passed
                            // in.
                            gRetNodeID = new Guid(dti.Reader.Value);
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode, e.Message);
            }

            return nRetCode;
        }






        /// <summary>
        /// Gets the instructor's host URL for the given node.
        /// </summary>
        /// <param name="gnodeid">NodeID</param>
        /// <param name="strHostURL">Returned host URL</param>
        /// <returns></returns>
        public int FlaGetInstConfig(Guid gnodeid, ref string strHostURL)
        {
            int         nRetCode    = 0;
            String      sOut        = String.Empty;
            String      sIn         = String.Empty;
            NordeDorTranWriter dto    = new NordeDorTranWriter();

            dto.Writer.WriteStartElement("NORDEDOR");
            dto.Writer.WriteAttributeString("REQ", "SRV");

            dto.Writer.WriteStartElement("SRV");
            // This is the same request shape as INTGetInstConfig, but it uses transaction 7001 and
            // reads FMS instead of HURL.
            dto.Writer.WriteAttributeString("TRN", Convert.ToString( TRN_SRV_GET_INSTRUCTOR_INFO_BY_UID));

            dto.Writer.WriteStartElement("TRN");
            dto.Writer.WriteAttributeString("NID", gnodeid.ToString());
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.Flush();

            sOut = dto.Out;

            string nmsg = "";

            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            if (0 != (nRetCode = GetRetCode(ref dti)))
            {
                return nRetCode;
            }

            try
            {
                dti.Reader.Read();

                if (dti.Reader.Name != "DAT")
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }

                while (dti.Reader.MoveToNextAttribute())
                {
                    switch (dti.Reader.Name)
                    {
                        // Only FMS is copied. strHostURL stays unchanged if the reply lacks it.
                        case "FMS":
                            strHostURL = dti.Reader.Value;
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode, e.Message);
            }

            return nRetCode;
        }

        /// <summary>
        /// Tell the server that we are late on the data stream
        /// </summary>
        /// <param name="gnodeid"></param>
        /// <param name="dclassid"></param>
        /// <returns></returns>
        public int MediaLateStart(Guid gnodeid, Guid dclassid)
        {
            int nRetCode = 0;
            String sOut = String.Empty;
            String sIn = String.Empty;
            NordeDorTranWriter dto = new NordeDorTranWriter();

            dto.Writer.WriteStartElement("NORDEDOR");
            dto.Writer.WriteAttributeString("REQ", "SRV");

            dto.Writer.WriteStartElement("SRV");
            // Sends node and class IDs under the attendance transaction. The reply carries no data
            // that is read here.
            dto.Writer.WriteAttributeString("TRN", Convert.ToString(TRN_REPORT_ATTENDANCE));

            dto.Writer.WriteStartElement("TRN");
            dto.Writer.WriteAttributeString("NID", gnodeid.ToString());
            dto.Writer.WriteAttributeString("CID", dclassid.ToString());
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.Flush();

            sOut = dto.Out;

            string nmsg = "";

            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            // Parsing goes no further than GetRetCode. The result is the server's RET, or a
            // structure or parse code from GetRetCode.
            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            // No DAT element is required. A reply of just <NORDEDOR RET="0"/> gives 0.
            nRetCode = GetRetCode(ref dti);
            return nRetCode;
        }

        /// <summary>
        /// Asks the server for the current update version
        /// </summary>
        /// <param name="strShortName"></param>
        /// <param name="customerToken"></param>
        /// <param name="strUpdateVersion"></param>
        /// <returns></returns>
        public virtual int GetUpdateVersion( string strShortName, string customerToken, out string strUpdateVersion)
        {
            int nRetCode = 0;
            String sOut = String.Empty;
            String sIn = String.Empty;
            NordeDorTranWriter dto = new NordeDorTranWriter();

            // An out parameter must be assigned before any return. So strUpdateVersion is empty on
            // every failure path and whenever VER is absent.
            strUpdateVersion = string.Empty;

            dto.Writer.WriteStartElement("NORDEDOR");
            dto.Writer.WriteAttributeString("REQ", "SRV");

            dto.Writer.WriteStartElement("SRV");
            dto.Writer.WriteAttributeString("TRN", Convert.ToString(TRN_SRV_GET_UPDATE_VERSION));

            dto.Writer.WriteStartElement("TRN");
            // Both strings go into the request as given. WriteAttributeString escapes characters
            // such as & and quotes inside the attribute value.
            dto.Writer.WriteAttributeString("SNM", strShortName);
            dto.Writer.WriteAttributeString("DPG", customerToken);
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.WriteEndElement();
            dto.Writer.Flush();

            sOut = dto.Out;

            string nmsg = "";

            if (0 != (nRetCode = http.SyncServerCall(sOut, ref sIn, ref nmsg)))
            {
                return nRetCode;
            }

            NordeDorTranReader dti = new NordeDorTranReader(sIn);

            if (0 != (nRetCode = GetRetCode(ref dti)))
            {
                return nRetCode;
            }

            try
            {
                dti.Reader.Read();

                // Here a reply with no DAT element returns the 0 from GetRetCode, so the caller
                // sees success with an empty version.
                if (dti.Reader.Name != "DAT")
                {
                    return nRetCode;
                }

                while (dti.Reader.MoveToNextAttribute())
                {
                    switch (dti.Reader.Name)
                    {
                        // VER is copied as raw text. The version string is not parsed or checked
                        // here.
                        case "VER":
                            strUpdateVersion = dti.Reader.Value;
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                // Parse failures use the same code, 900010014, as the other methods, but they are
                // logged through Log.WriteError with the code.
                nRetCode = 900010014;
                Log.WriteError(nRetCode, e.Message);
            }

            return nRetCode;
        }


		#region Private Methods

		/// <summary>
		/// Reads the reply root and returns its RET value as an int, leaving the reader on the RET
		/// attribute or on the attribute after it. It returns 900000005 when the first node is not
		/// NORDEDOR and 900000016 when RET is not the first attribute. A WebException is mapped
		/// through NordeDorSend.GetCommError, and any other read failure gives 900000000. For
		/// example, &lt;NORDEDOR RET="42" MSG="text"&gt; returns 42 and registers "text" under 42.
		/// </summary>
		private int GetRetCode( ref NordeDorTranReader dti )
		{
			//reads the return code from the transaction (returns an int)
			//opens up the TRN and finds the "RET" attribute
			//then determines what type of code it is

			int nRetCode = 0;

            try
            {
                // The first node must be the NORDEDOR root, otherwise 900000005 is returned.
                dti.Reader.Read();

                if (dti.Reader.Name != "NORDEDOR")
                {
                    nRetCode = 900000005;
                    return nRetCode;
                }

                // RET must be the first attribute. With <NORDEDOR MSG="x" RET="0"> the name check
                // below fails and 900000016 is returned.
                dti.Reader.MoveToFirstAttribute();

                if (dti.Reader.Name != "RET")
                {
                    nRetCode = 900000016;
                    return nRetCode;
                }
            }
            catch (System.Net.WebException e)
            {
                Log.WriteException(e);
                nRetCode = NordeDorSend.GetCommError(e);
                return nRetCode;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                nRetCode = 900000000;
                return nRetCode;
            }

            try
            {
                // Convert.ToInt32 throws on text that is not a number, such as "abc", or on a
                // value past int range, such as "9999999999". The catch below then returns
                // 900000000.
                nRetCode = Convert.ToInt32(dti.Reader.Value);

                // MSG is only read when it is the attribute right after RET. If RET is the only
                // attribute, the move fails, the name check fails and nothing is registered.
                dti.Reader.MoveToNextAttribute();
                try
                {
                    if (dti.Reader.Name == "MSG")
                    {
                        String strErrorDescription = dti.Reader.Value;
                        // The server's description is stored against the code just returned. A
                        // failure to store it is logged, but nRetCode keeps the RET value.
                        Errors.AddDefinition(nRetCode, strErrorDescription);
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                    Log.WriteError("Exception occurred when trying to add server-provided error message to the dictionary.  Message will be ignored.");
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                nRetCode = 900000000;
            }

            return nRetCode;
		}


		#endregion

        /// <summary>
        /// 100 * 1024 = 102400 bytes. The field is static but not readonly, so its value can be
        /// changed while the program runs.
        /// </summary>
        private static int MAX_UPLOAD_CHUNK_SIZE = 100 * 1024;

	}
}
