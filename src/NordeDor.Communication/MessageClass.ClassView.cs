/*
 * Wraps server transactions for classes and their notebooks as typed calls that return an int
 * status code. Each method builds one XML request in a fresh NordeDorTranWriter, sends it through
 * the shared http member as a blocking call, and wraps the reply string in a NordeDorTranReader.
 * GetRetCode then checks the reply's return code. Query methods go on to load the rest of the
 * reply into a caller's DataSet, sometimes after reading attributes of a DAT element into ref
 * outputs; command methods return the checked code alone. The methods share no state among
 * themselves beyond http and Log, so they can be called in any order.
 */
using System;
using System.Data;

using NordeDor.Common;

namespace NordeDor.Communication
{
    public partial class MessageClass
    {
        /// <summary>
        /// Sends transaction 27 with only the node id and, on success, loads the reply into dsData.
        /// A failure from the transport or from GetRetCode returns before parsing, so dsData is not
        /// touched on those paths.
        /// </summary>
        public int GetCVActiveClasses(Guid gNodeID, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            // A new writer is made for each call, so no request text carries over from an earlier
            // call.
            NordeDorTranWriter TW = new NordeDorTranWriter();

			// Every request in this class has the same shape: a NORDEDOR root marked REQ="SRV", an
			// SRV element whose TRN attribute picks the server transaction, and an inner TRN
			// element carrying that transaction's parameters. The server reads them by these short
			// names, so renaming or moving an attribute breaks the request.
			TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

			TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 27.ToString());

				TW.Writer.WriteStartElement("TRN");
					TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
				TW.Writer.WriteEndElement();

			TW.Writer.WriteEndElement();

			TW.Writer.WriteEndElement();

			// Flushing before TW.Out is read makes sure no element written above is still held in
			// the writer's buffer when the request is sent.
			TW.Writer.Flush();

            // The call blocks until the server answers. A non-success code here is passed straight
            // back, and sResp is only parsed after a success.
            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            // GetRetCode reads the server's status from the reply. Only RC_SUCCESS lets the method
            // go on to read data from the same reader.
            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                // After GetRetCode, one Read steps to the next node. MoveToContent then skips
                // whitespace, comments and processing instructions, so ReadXml starts on a content
                // node.
                TR.Reader.Read();
                TR.Reader.MoveToContent();
                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                // Any exception while reading, such as malformed XML or a null dsData, lands here.
                // Its message is logged and the method returns this fixed code instead of the
                // exception.
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }


        /// <summary>
        /// Same flow as GetCVActiveClasses, but it sends transaction 61 and adds the CUR flag
        /// alongside the node id.
        /// </summary>
        public int GetCVClassesEx(Guid gNodeID, bool bCurrent, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 61.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            // bool.ToString writes "True" or "False", so the flag goes out with a leading capital.
            TW.Writer.WriteAttributeString("CUR", bCurrent.ToString());
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();
                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }


        /// <summary>
        /// Sends transaction 1009 with node id, class id and the CUR flag, and loads the reply into
        /// dsData on success.
        /// </summary>
        public int GetNoteBooksHaveTextList(Guid gNodeID, Guid gDClassID, bool bCurrent, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 1009.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteAttributeString("CID", gDClassID.ToString());
            TW.Writer.WriteAttributeString("CUR", bCurrent.ToString());
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();
                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }


        /// <summary>
        /// Sends the same transaction 1010 as GetNoteBookHasText, with the same attributes plus
        /// SHR. The two methods differ only in whether the shared flag is present in the request.
        /// </summary>
        public int GetNoteBookHasText54(Guid gNodeID, Guid gDClassID, string sNotebookName, string sSearchString, bool bShared, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 1010.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteAttributeString("CID", gDClassID.ToString());
            // The notebook name and search string go out as attribute text. XmlWriter escapes
            // characters such as &, < and quotes, so free text does not break the request's XML.
            TW.Writer.WriteAttributeString("NBN", sNotebookName);
            TW.Writer.WriteAttributeString("SST", sSearchString);
            TW.Writer.WriteAttributeString("SHR", bShared.ToString());

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();
                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Transaction 1010 without an SHR attribute; the reply is loaded into dsData on success
        /// just as in the overload above.
        /// </summary>
        public int GetNoteBookHasText(Guid gNodeID, Guid gDClassID, string sNotebookName, string sSearchString, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 1010.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteAttributeString("CID", gDClassID.ToString());
            TW.Writer.WriteAttributeString("NBN", sNotebookName);
            TW.Writer.WriteAttributeString("SST", sSearchString);
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();
                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        



        /// <summary>
        /// Sends transaction 28. It first reads attributes of the reply's DAT element into
        /// bUseSemester, then loads the content after DAT into dsData.
        /// </summary>
        public int GetCVPreviousClasses(Guid gNodeID, ref DataSet dsData, ref bool bUseSemester)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 28.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();

                // This return happens inside the try but not through the catch, so a reply that
                // does not start with DAT yields 900000017 and nothing is logged.
                if (TR.Reader.Name != "DAT")
                    return 900000017;

                bool bMore = true;

                // The first pass sees the DAT element itself, which matches no case.
                // MoveToNextAttribute then moves to the first attribute and on through the rest,
                // returning false after the last one.
                while (bMore)
                {
                    switch (TR.Reader.Name)
                    {
                        case "USE":
                            {
                                // bUseSemester is only assigned when a USE attribute is present;
                                // otherwise the caller's value stays. Convert.ToBoolean accepts
                                // "true" or "false" in any letter case, and any other text throws
                                // into the catch below.
                                bUseSemester = Convert.ToBoolean(TR.Reader.Value);
                                break;
                            }
                    }

                    bMore = TR.Reader.MoveToNextAttribute();
                }

                // A Read made while positioned on an attribute moves past the element's attributes
                // to the next node. MoveToContent then lands on the data that ReadXml loads.
                TR.Reader.Read();
                TR.Reader.MoveToContent();

                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Transaction 29 with only the node id; it uses the same read path into dsData as
        /// GetCVActiveClasses.
        /// </summary>
        public int GetCVOfferedClasses(Guid gNodeID, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 29.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();

                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Transaction 30 scoped by node and class id; the reply is loaded into dsData on success.
        /// </summary>
        public int GetCVClassNotes(Guid gNodeID, Guid gClassID, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();


            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 30.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();

                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Transaction 31 scoped by node and class id; the reply is loaded into dsData on success.
        /// </summary>
        public int GetCVClassParticipants(Guid gNodeID, Guid gClassID, ref DataSet dsData)
        {
            int nRet = 0;
            string sResp = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();


            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 31.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, 3);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            try
            {
                TR.Reader.Read();
                TR.Reader.MoveToContent();

                //Success:
                dsData.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Sends transaction 33 with the old name in NBN and the new name in NNB. It reads no data
        /// back, so the result is just the transport or server return code.
        /// </summary>
        public int GetCVRenameNB(Guid gNodeID, Guid gDClassID, string strONB, string strNNB)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 33.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gDClassID.ToString());
                TW.Writer.WriteAttributeString("NBN", strONB);
                TW.Writer.WriteAttributeString("NNB", strNNB);
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            // This call uses the SyncServerCall overload with a second ref string in place of the
            // numeric argument; only its return code and sResp are used afterwards.
            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 34 names the notebook to delete by node, class and notebook name; only the
        /// status comes back.
        /// </summary>
        public int GetCVDeleteNB(Guid gNodeID, Guid gDClassID, string strNB)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 34.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gDClassID.ToString());
                TW.Writer.WriteAttributeString("NBN", strNB);
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }


        /// <summary>
        /// Sends transaction 35. The source is given by CID and NBN and the target by NCI and NNB,
        /// so a notebook can be copied into another class under a new name.
        /// </summary>
        public int GetCVCopyNB(Guid gNodeID, Guid gOldDClassID, string strONB, Guid gNewDClassID, string strNNB)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 35.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gOldDClassID.ToString());
                TW.Writer.WriteAttributeString("NBN", strONB);
                TW.Writer.WriteAttributeString("NCI", gNewDClassID.ToString());
                TW.Writer.WriteAttributeString("NNB", strNNB);
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 32 takes the user id as a plain string, written into UID unchanged, next to
        /// node and class ids.
        /// </summary>
        public int GetCVBlockClassUser(Guid gNodeID, string userID, Guid gClassID)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 32.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("UID", userID);
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 48 identified by node and class id; the method returns only the status code.
        /// </summary>
        public int CVDeleteClass(Guid gNodeID, Guid gClassID)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 48.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 49 with TYP "1" and no date; the overload below sends the same transaction
        /// with TYP "2" and an EDT value.
        /// </summary>
        public int CVExtendClass(Guid gNodeID, Guid gClassID)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 49.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteAttributeString("TYP", "1");
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Sends transaction 49 with TYP "2" plus an end date, so the request carries an explicit
        /// date.
        /// </summary>
        public int CVExtendClass(Guid gNodeID, Guid gClassID, DateTime endDate)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";
            // A fixed en-US culture makes the date text the same on every client, in the general
            // pattern M/d/yyyy h:mm:ss tt, whatever culture the process runs under.
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 49.ToString());

            TW.Writer.WriteStartElement("TRN");
            TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
            TW.Writer.WriteAttributeString("CID", gClassID.ToString());
            TW.Writer.WriteAttributeString("TYP", "2");
            // The DateTime is sent as is, with no conversion to UTC.
            TW.Writer.WriteAttributeString("EDT", endDate.ToString(ci));
            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 54 with TYP "1" and no dates; the overload below adds SDT and EDT under TYP
        /// "2".
        /// </summary>
        public int CVCopyClass(Guid gNodeID, Guid gClassID)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 54.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteAttributeString("TYP", "1");
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Transaction 54 with TYP "2". Both dates are written in the en-US general pattern,
        /// including their time part.
        /// </summary>
        public int CVCopyClass(Guid gNodeID, Guid gClassID, DateTime startDate, DateTime endDate)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 54.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("CID", gClassID.ToString());
                TW.Writer.WriteAttributeString("TYP", "2");
                TW.Writer.WriteAttributeString("SDT", startDate.ToString(ci));
                TW.Writer.WriteAttributeString("EDT", endDate.ToString(ci));
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            return nRet;
        }

        /// <summary>
        /// Sends transaction 46 and reads the reply's DAT attributes into the many ref outputs. It
        /// then loads the rest of the reply into autoValues.
        /// </summary>
        public int GetCVDclassRequired(Guid gNodeID, ref int nRequiredFields, ref int nAutoName, ref int nAutoDesc,
            ref bool bUseSemester, ref int nSemesterID, ref int nCycleID , ref string strSemesterName, ref int nSemesterYear, ref DateTime dtToday, ref DataSet autoValues)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";

            // dtToday comes from the client clock at midnight and is set before the server call.
            // It therefore changes even when the method returns a failure code.
            dtToday = System.DateTime.Today;

            NordeDorTranWriter TW = new NordeDorTranWriter();


            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 46.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();

            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            nRet = GetRetCode(ref TR);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            // These resets run only after both status checks pass, so on failure the outputs keep
            // the caller's values. nCycleID is not reset, so it keeps the value passed in when the
            // reply has no CYC attribute.
            nRequiredFields = 0;
            nAutoName = 0;
            nAutoDesc = 0;
            bUseSemester = false;
            nSemesterID = 0;
            strSemesterName = "";
            nSemesterYear = 0;

            try
            {
                TR.Reader.Read();

                if (TR.Reader.Name != "DAT")
                    return 900000017;

                bool bMore = true;

                // The same attribute walk as in GetCVPreviousClasses. Here REQ is an attribute of
                // the reply's DAT element and has no link to the REQ attribute on the request
                // root.
                while (bMore)
                {
                    switch (TR.Reader.Name)
                    {
                        case "REQ":
                            {
                                // Convert.ToInt32 throws on non-numeric text. The catch then
                                // returns 900010014, and outputs assigned before the bad attribute
                                // keep their new values.
                                nRequiredFields = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }
                        case "NAM":
                            {
                                nAutoName = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }
                        case "DES":
                            {
                                nAutoDesc = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }
                        case "USI":
                            {
                                bUseSemester = Convert.ToBoolean(TR.Reader.Value);
                                break;
                            }
                        case "SID":
                            {
                                nSemesterID = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }
                        case "SNM":
                            {
                                strSemesterName = TR.Reader.Value;
                                break;
                            }
                        case "SYR":
                            {
                                nSemesterYear = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }
                        case "CYC":
                            {
                                nCycleID = Convert.ToInt32(TR.Reader.Value);
                                break;
                            }

                    }

                    bMore = TR.Reader.MoveToNextAttribute();
                }

                // After the attribute walk, the reader steps past DAT to the following content,
                // which ReadXml loads into autoValues rather than into a dsData parameter.
                TR.Reader.Read();
                TR.Reader.MoveToContent();

                //Success:
                autoValues.ReadXml(TR.Reader);
            }
            catch (Exception e)
            {
                nRet = 900010014;
                Log.WriteFormatted("Error: " + nRet.ToString(), e.Message);
            }

            return nRet;
        }

        /// <summary>
        /// Sends transaction 47 with one attribute per parameter, covering names, dates, course
        /// details and semester ids. Only the status code comes back.
        /// </summary>
        public int CVAddClass(Guid gNodeID,
            int nSemesterID, int nSemesterYear, DateTime dStartDate, DateTime dEndDate,
            string strName, string strDesc, string strDepartment, string strCourse, string strCourseSection,
            int nPeriod, int nGrade, string strLocation, string strDaysTimes, string strTitle, string strInstructor)
        {
            int nRet = 0;
            string sResp = "";
            string sMime = "";
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            NordeDorTranWriter TW = new NordeDorTranWriter();

            TW.Writer.WriteStartElement("NORDEDOR");
            TW.Writer.WriteAttributeString("REQ", "SRV");

            TW.Writer.WriteStartElement("SRV");
            TW.Writer.WriteAttributeString("TRN", 47.ToString());

                TW.Writer.WriteStartElement("TRN");
                TW.Writer.WriteAttributeString("NID", gNodeID.ToString());
                TW.Writer.WriteAttributeString("NAM", strName);
                TW.Writer.WriteAttributeString("DES", strDesc);
                // The dates are sent as given with no time-zone conversion, and "d" keeps only
                // the date part, so the calendar day the caller chose is the one sent.
                TW.Writer.WriteAttributeString("STA", dStartDate.ToString("d", ci));
                // In en-US the "d" pattern is M/d/yyyy, with no leading zeros and a four-digit
                // year, for both STA and END.
                TW.Writer.WriteAttributeString("END", dEndDate.ToString("d", ci));
                TW.Writer.WriteAttributeString("DEP", strDepartment);
                TW.Writer.WriteAttributeString("COR", strCourse);
                TW.Writer.WriteAttributeString("CRS", strCourseSection);
                // Integers are written with plain ToString, so period, grade and the semester
                // values go out as decimal digits.
                TW.Writer.WriteAttributeString("PER", nPeriod.ToString());
                TW.Writer.WriteAttributeString("GRD", nGrade.ToString());
                TW.Writer.WriteAttributeString("LOC", strLocation);
                TW.Writer.WriteAttributeString("DTS", strDaysTimes);
                TW.Writer.WriteAttributeString("TIT", strTitle);
                TW.Writer.WriteAttributeString("SYR", nSemesterYear.ToString());
                TW.Writer.WriteAttributeString("SID", nSemesterID.ToString());
                TW.Writer.WriteAttributeString("INS", strInstructor);
                TW.Writer.WriteEndElement();

            TW.Writer.WriteEndElement();
            TW.Writer.WriteEndElement();
            TW.Writer.Flush();

            nRet = http.SyncServerCall(TW.Out, ref sResp, ref sMime);
            if (nRet != TranConsts.RC_SUCCESS)
                return nRet;

            NordeDorTranReader TR = new NordeDorTranReader(sResp);

            // No data is read from the reply; the server's return code is the whole result.
            nRet = GetRetCode(ref TR);
            return nRet;
        }
    }
}
