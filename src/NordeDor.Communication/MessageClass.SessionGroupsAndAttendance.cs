/*
 * Client-side calls for session, group and attendance transactions. Each method builds a small XML
 * request with NordeDorTranWriter, sends it synchronously through http.SyncServerCall, and parses
 * the XML reply with NordeDorTranReader. Every request that is sent nests the same three outer
 * levels: a root element naming the request kind, an element of that kind holding the transaction
 * number, and a TRN element whose attributes carry the node and class Guids and other parameters.
 * A nonzero transport or server code is handed straight back. Exceptions caught while parsing are
 * logged and reported as 900010014. Several methods walk the attributes of one data element and
 * copy the ones they recognise into ref parameters, so an output changes only when its attribute
 * is present.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Xml.Serialization;
using System.Globalization;

using NordeDor.Common;

namespace NordeDor.Communication
{
    public partial class MessageClass
    {
        /// <summary>
        /// Runs one of transactions 16 to 19 for a node and class. For 16 and 17 it also copies the
        /// reply's settings into the ref parameters. The request carries NID, CID and the useMedia
        /// flag. A ref value whose attribute is missing from the reply's data element keeps what
        /// the caller passed in.
        /// </summary>
        public int SessionControl(Guid gNodeID, Guid gClassID,
            bool useMedia,
            ref int dClassUserTypeID, ref int roleTypeID, ref int sendWaitTime,
            ref int receiveWaitTime, ref int currentMID, ref bool bJoinUseMedia,
            int nTransaction, ref int nDemoModeLimit)
        {
            // Zero means success throughout. Each early return hands back whichever nonzero code
            // stopped the work.
            int nRetCode = 0;
            string conErrorMessage = "";

            // The transaction number is checked before anything is built or sent. Only 16 through
            // 19 pass; any other value, for example 20, yields 900000044 with no network call.
            switch (nTransaction)
            {
                case 16:
                case 17:
                case 18:
                case 19:
                    break;
                default:
                    nRetCode = 900000044;
                    break;
            }
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranWriter sinSer;
            sinSer = new NordeDorTranWriter();
            // Request envelope: a root whose REQ attribute names the request kind, then an element
            // of that kind whose TRN attribute holds the transaction number, then a TRN element
            // whose attributes are the parameters. The three WriteEndElement calls below close
            // these innermost first.
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                                               nTransaction.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gClassID.ToString());
            // bool.ToString writes "True" or "False", the spelling Convert.ToBoolean accepts when
            // this code parses boolean attributes in replies.
            sinSer.Writer.WriteAttributeString(Config.MED_STR,
                                               useMedia.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            // Flush runs before Out is read so that everything written so far is in the output
            // handed to the server.
            sinSer.Writer.Flush();
            string strIn = "";
            // Synchronous round trip. strIn receives the reply XML and conErrorMessage any
            // connection error text, which is not passed on to the caller. A nonzero code here is
            // returned before any parsing.
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            // Both transaction pairs check the root in the same way. Only 16 and 17 then expect a
            // DAT element carrying values.
            switch (nTransaction)
            {
                case 16:
                case 17:
                    try
                    {
                        // The first Read lands on the root element. Any other name means the reply
                        // is not in the expected shape, and 900000005 is returned.
                        outRes.Reader.Read();
                        if (outRes.Reader.Name != Config.NORDEDOR_STR)
                        {
                            nRetCode = 900000005;
                            return nRetCode;
                        }
                        // The return code must be the root's first attribute, so attribute order
                        // matters here, unlike in the DAT walk below.
                        outRes.Reader.MoveToFirstAttribute();
                        if (outRes.Reader.Name != Config.RET_STR)
                        {
                            nRetCode = 900000016;
                            return nRetCode;
                        }
                        // This is the server's own code. A nonzero value is returned unchanged
                        // before any ref parameter is touched.
                        nRetCode = Convert.ToInt32(outRes.Reader.Value);
                        if (nRetCode != 0)
                        {
                            return nRetCode;
                        }
                        // Read leaves the root's attributes and moves to the next node, which must
                        // be the DAT element or 900000017 is returned.
                        outRes.Reader.Read();
                        if (outRes.Reader.Name != Config.DAT_STR)
                        {
                            nRetCode = 900000017;
                            return nRetCode;
                        }

                        // Do-while: the first pass looks at the element itself.
                        // MoveToNextAttribute then steps onto its first attribute and each later
                        // one until it returns false. Attributes may come in any order, and
                        // unknown ones are skipped.
                        do
                        {
                            switch (outRes.Reader.Name)
                            {
                                case Config.DCT_STR:
                                    dClassUserTypeID = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                                case Config.RCI_STR:
                                    roleTypeID = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                                case Config.SWT_STR:
                                    sendWaitTime = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                                case Config.RWT_STR:
                                    receiveWaitTime = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                                case Config.MID_STR:
                                    currentMID = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                                case Config.MED_STR:
                                    // Convert.ToBoolean accepts "True" or "False" in any letter
                                    // case. Other text throws and ends in the catch below.
                                    bJoinUseMedia =
                                        Convert.ToBoolean(outRes.Reader.Value);
                                    break;
                                case Config.DML_STR:
                                    nDemoModeLimit = Convert.ToInt32(outRes.Reader.Value);
                                    break;
                            }
                        }
                        while (outRes.Reader.MoveToNextAttribute());
                    }
                    catch (Exception e)
                    {
                        // Any exception from reading or converting, such as a non-numeric value,
                        // is logged and reported as 900010014. Ref values assigned before the
                        // failing attribute keep their new values.
                        nRetCode = 900010014;
                        Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                           e.Message);
                    }
                    break;
                case 18:
                case 19:
                    try
                    {
                        outRes.Reader.Read();
                        if (outRes.Reader.Name != Config.NORDEDOR_STR)
                        {
                            nRetCode = 900000005;
                            return nRetCode;
                        }
                        outRes.Reader.MoveToFirstAttribute();
                        if (outRes.Reader.Name != Config.RET_STR)
                        {
                            nRetCode = 900000016;
                            return nRetCode;
                        }
                        // For 18 and 19 the server's return code is the whole result, whether it
                        // is zero or not.
                        nRetCode = Convert.ToInt32(outRes.Reader.Value);
                    }
                    catch (Exception e)
                    {
                        nRetCode = 900010014;
                        Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                           e.Message);
                    }
                    break;
            }
            return nRetCode;
        }

        /// <summary>
        /// Sends transaction 100 as a SES request carrying caller-built items and collects the
        /// objects the server sends back. nMessageID is both sent and overwritten by the MID in the
        /// reply. inSession is refreshed from the STS attribute. Returned objects are appended to
        /// qIn as standalone XML strings, after whatever the queue already holds.
        /// </summary>
        public int SessionDataSend(Guid gNodeID, Guid gDClassID, ref int nMessageID,
            ref bool inSession, int nItemCount, StringBuilder strData, ref Queue qIn,
            ref string conErrorMessage, int nMyGroup)
        {
            int nRetCode = 0;

            // This is the one request here whose kind is SES rather than SRV, with the transaction
            // number fixed at 100.
            NordeDorTranWriter dataOut = new NordeDorTranWriter();
            dataOut.Writer.WriteStartElement(Config.NORDEDOR_STR);
            dataOut.Writer.WriteAttributeString(Config.REQ_STR, Config.SES_STR);
            dataOut.Writer.WriteStartElement(Config.SES_STR);
            dataOut.Writer.WriteAttributeString(Config.TRN_STR,
                                                100.ToString());
            dataOut.Writer.WriteStartElement(Config.TRN_STR);
            dataOut.Writer.WriteAttributeString(Config.NID_STR,
                                                gNodeID.ToString());
            dataOut.Writer.WriteAttributeString(Config.CID_STR,
                                                gDClassID.ToString());
            dataOut.Writer.WriteAttributeString(Config.MID_STR,
                                                nMessageID.ToString());
            // NUM is sent exactly as the caller supplied it and is not compared with the content
            // of strData.
            dataOut.Writer.WriteAttributeString(Config.NUM_STR,
                                                nItemCount.ToString());
            dataOut.Writer.WriteAttributeString(Config.MYG_STR,
                                                nMyGroup.ToString());
            // WriteRaw inserts strData unescaped as the TRN element's content, so it must already
            // be well-formed XML. The attribute writes have to come first, because an XmlWriter
            // cannot add attributes once content has been written.
            dataOut.Writer.WriteRaw(strData.ToString());
            dataOut.Writer.WriteEndElement();
            dataOut.Writer.WriteEndElement();
            dataOut.Writer.WriteEndElement();
            dataOut.Writer.Flush();
            string strIn = "";

            //Off into the network we go downstairs
            nRetCode = http.SyncServerCall(dataOut.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            //Massage the data received
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            try
            {
                // Same root and RET checks as SessionControl, returning 900000005 or 900000016 on
                // a mismatch.
                outRes.Reader.Read();
                if (outRes.Reader.Name != Config.NORDEDOR_STR)
                {
                    nRetCode = 900000005;
                    return nRetCode;
                }
                outRes.Reader.MoveToFirstAttribute();
                if (outRes.Reader.Name != Config.RET_STR)
                {
                    nRetCode = 900000016;
                    return nRetCode;
                }
                nRetCode = Convert.ToInt32(outRes.Reader.Value);
                if (nRetCode != 0)
                {
                    // 900000110 is the only server code that also marks the session as ended
                    // before returning. Other nonzero codes leave inSession as it was.
                    if (nRetCode == 900000110)
                    {
                        inSession = false;
                    }
                    return nRetCode;
                }
                //Find the MID
                outRes.Reader.MoveToNextAttribute();
                // The attributes after RET are read by position: MID must come second (otherwise
                // 900000057) and STS third (otherwise 900000067).
                if (outRes.Reader.Name != Config.MID_STR)
                {
                    nRetCode = 900000057;
                    return nRetCode;
                }
                // The reply's MID replaces the caller's value. If the caller passes the same
                // variable on its next call, the updated number is sent.
                nMessageID = Convert.ToInt32(outRes.Reader.Value);
                outRes.Reader.MoveToNextAttribute();
                if (outRes.Reader.Name != Config.STS_STR)
                {
                    nRetCode = 900000067;
                    return nRetCode;
                }
                inSession = Convert.ToBoolean(outRes.Reader.Value);
                // Each Read moves to the next node. Collection continues only while that node is
                // named OBJ, so the first node with any other name ends the loop.
                while (outRes.Reader.Read())
                {
                    if (outRes.Reader.Name != Config.OBJ_STR)
                    {//end of data
                        break;
                    }

                    //Find the MID
                    string strMessageID = null;
                    string strXml;
                    string element;
                    // Scans the object's attributes for MID. strMessageID stays null when there is
                    // none, and the concatenation below then writes an empty MID value.
                    while (outRes.Reader.MoveToNextAttribute())
                    {
                        switch (outRes.Reader.Name)
                        {
                            case Config.MID_STR:
                                strMessageID = outRes.Reader.Value;
                                break;
                        }
                    }
                    //Read the rest of the XML element.  The meat
                    outRes.Reader.Read();
                    // ReadOuterXml returns the markup of the node the reader now sits on, the
                    // first node inside the object, and advances past it.
                    strXml = outRes.Reader.ReadOuterXml();
                    // Rebuilds the wrapper with MID as its only attribute. For a MID of 42 and
                    // inner markup <a/>, the queued string is an OBJ element with MID="42" wrapped
                    // around <a/>.
                    element = "<" + Config.OBJ_STR + " " +
                              Config.MID_STR + "=\"" + strMessageID + "\">";
                    element += strXml;
                    element += "</" + Config.OBJ_STR + ">";
                    //Enqueue it into the passed queue
                    qIn.Enqueue(element);
                }
            }
            catch (Exception e)
            {
                // Parsing errors are logged and reported as 900010014. Items enqueued before the
                // failure stay in qIn, and nMessageID and inSession keep any values already set.
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Sends transaction 21 listing node IDs as PTC children of the TRN element. Only the
        /// resulting code comes back.
        /// </summary>
        public int SessionCmdSendPC(Guid gNodeID, Guid gDClassID, List<string> uList)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                21.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            // NUM comes from uList.Count, so it always equals the number of PTC children written
            // below. An empty list sends NUM "0" and no children.
            sinSer.Writer.WriteAttributeString(Config.NUM_STR,
                                               uList.Count.ToString());
            for (int i = 0; i < uList.Count; i++)
            {
                // Each entry is written as the given string, with no Guid parsing. The writer
                // escapes attribute text.
                sinSer.Writer.WriteStartElement(Config.PTC_STR);
                sinSer.Writer.WriteAttributeString(Config.NID_STR, uList[i]);
                sinSer.Writer.WriteEndElement();
            }
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            // GetRetCode works on the reader passed by ref and supplies this method's final
            // result. Nothing beyond the code is read from the reply.
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }

        /// <summary>
        /// Sends transaction 65 with one GRP child per row of the first table in ds, each pairing a
        /// NodeID with a GroupNo.
        /// </summary>
        public int SessionCmdSendGM(Guid gNodeID, Guid gDClassID, DataSet ds)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                65.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());

            // ds must contain at least one table, and that table must have NodeID and GroupNo
            // columns. Otherwise indexing throws, and this method does not catch it. A DBNull cell
            // becomes an empty attribute through ToString.
            DataTable dt = ds.Tables[0];
            int count = dt.Rows.Count;

            // For a table of 3 rows, NUM is "3" and three GRP elements follow, in row order.
            sinSer.Writer.WriteAttributeString(Config.NUM_STR,
                                               count.ToString());
            for (int i = 0; i < count; i++)
            {
                sinSer.Writer.WriteStartElement(Config.GRP_STR);
                sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                                   dt.Rows[i]["NodeID"].ToString());
                sinSer.Writer.WriteAttributeString(Config.GNO_STR,
                                                   dt.Rows[i]["GroupNo"].ToString());
                sinSer.Writer.WriteEndElement();
            }
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes;
            outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }
        /// <summary>
        /// Asks for transaction 51 and turns the reply's STA and NOW timestamps into an
        /// elapsed-time string in strDuration.
        /// </summary>
        public int SessionGetDuration(Guid gNodeID, Guid gDClassID, ref string strDuration)
        {
            int nRetCode = 0;

            // Both times start at DateTime(0), so a reply with neither attribute yields a zero
            // span, "00:00:00".
            DateTime startTime = new DateTime(0);
            DateTime currentTime = new DateTime(0);
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                51.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes;
            outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                outRes.Reader.Read();
                // A reply with no DAT element returns 900000017 and leaves strDuration as the
                // caller passed it.
                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                do
                {
                    // Timestamps are parsed with en-US rules, so month and day order and the AM/PM
                    // markers are read the same way whatever the local machine's culture is.
                    var culture = new CultureInfo("en-US");
                    string dTime;
                    switch (outRes.Reader.Name)
                    {
                        case Config.STA_STR:
                            dTime = outRes.Reader.Value;
                            startTime = DateTime.Parse(dTime, culture);
                            break;
                        case Config.NOW_STR:
                            dTime = outRes.Reader.Value;
                            currentTime = DateTime.Parse(dTime, culture);
                            break;
                    }
                }
                while (outRes.Reader.MoveToNextAttribute());
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            // This runs even after a caught exception, using whichever times were parsed. Example:
            // STA 10:00:00 AM and NOW 11:30:15 AM give "01:30:15". A span of a day or more gains a
            // day count, such as "1.02:00:00".
            TimeSpan ts = currentTime.Subtract(startTime);
            strDuration = ts.ToString();
            return nRetCode;
        }

        /// <summary>
        /// Requests transaction 45 with the caller's user flags and loads the returned user rows
        /// into dsData.
        /// </summary>
        public int GetSessionUsers(Guid gNodeID, Guid gDClassID, ref DataSet dsData, int nUserFlags)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                45.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            // nUserFlags is passed through as a decimal integer without interpretation.
            sinSer.Writer.WriteAttributeString(Config.UFS_STR,
                                               nUserFlags.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                //Get to this Element and read the rest
                outRes.Reader.Read();
                // MoveToContent skips whitespace, comments and processing instructions, so ReadXml
                // starts on an element.
                outRes.Reader.MoveToContent();
                // ReadXml reads from the reader's current element into the existing dsData, so the
                // caller must supply a DataSet instance rather than null.
                dsData.ReadXml(outRes.Reader);
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Fetches the session's media setting through transaction 6105 into useMedia.
        /// </summary>
        public int GetSessionMedia(Guid gNodeID, Guid gDClassID, ref bool useMedia)
        {
            int nRetCode = 0;
            string conErrorMessage = "";
            
            // A server whose ServerVersionNumber is below this threshold is not asked. useMedia is
            // set to false and 0 is returned without a network call.
            if (ServerVersionNumber < 4020302)
            {
                useMedia = false;
                return nRetCode;
            }

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                6105.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                outRes.Reader.Read();

                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                do
                {
                    switch (outRes.Reader.Name)
                    {
                        // Only UM is read. If it is absent, useMedia keeps the caller's value.
                        case Config.UM_STR:
                            useMedia = Convert.ToBoolean(outRes.Reader.Value);
                            break;
                    }
                }
                while (outRes.Reader.MoveToNextAttribute());
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Stores the caller's groups through transaction 63 by embedding their serialized form in
        /// a GRP element.
        /// </summary>
        public int SaveGroups(Guid gNodeID, Guid gDClassID, NordeDor.Common.StoredGroups groups)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            string groupData = groups.Serialize();

            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                63.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            // GRP is a fourth nesting level under TRN, which is why four WriteEndElement calls
            // follow instead of the usual three.
            sinSer.Writer.WriteStartElement(Config.GRP_STR);
            // An empty serialization sends an empty GRP element. Any other text is inserted
            // unescaped, so it must be well-formed XML.
            if (groupData != "")
            {
                sinSer.Writer.WriteRaw(groupData);
            }
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();

            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes;
            outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }

        /// <summary>
        /// Reads the stored groups back through transaction 64 and replaces the caller's reference
        /// with a newly loaded StoredGroups.
        /// </summary>
        public int GetGroups(Guid gNodeID, Guid gDClassID, ref NordeDor.Common.StoredGroups groups)
        {
            int nRetCode = 0;
            string conErrorMessage = "";
            string xml = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                64.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();

            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            NordeDorTranReader outRes;
            outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                outRes.Reader.Read();
                // Here the node after the return code must be GRP rather than DAT, but a mismatch
                // still reports 900000017.
                if (outRes.Reader.Name != Config.GRP_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                // MoveToElement puts the reader on the element itself, not on one of its
                // attributes, before the inner markup is read.
                outRes.Reader.MoveToElement();
                // ReadInnerXml returns the GRP content without the GRP tags, which is the same
                // shape SaveGroups writes. An empty GRP gives an empty string.
                xml = outRes.Reader.ReadInnerXml();
                // groups is replaced only when Load succeeds. On an exception the caller's
                // reference is unchanged.
                groups = NordeDor.Common.StoredGroups.Load(xml);
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Fetches the CDET and IDET values through transaction 60 into classDet and instDet.
        /// Either one keeps the caller's value if its attribute is missing.
        /// </summary>
        public int GetAttendanceDeterminer(Guid gNodeID, Guid gDClassID, 
                                           ref int classDet, ref int instDet)
        {
            int nRetCode = 0;

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                60.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            // strOut2 receives the connection error text from SyncServerCall and is not used
            // afterwards.
            string strOut2 = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref strOut2);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                outRes.Reader.Read();
                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                do
                {
                    switch (outRes.Reader.Name)
                    {
                        case Config.CDET_STR:
                            classDet = Convert.ToInt32(outRes.Reader.Value);
                            break;
                        case Config.IDET_STR:
                            instDet = Convert.ToInt32(outRes.Reader.Value);
                            break;
                    }
                }
                while (outRes.Reader.MoveToNextAttribute());
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Sends a single determiner value through transaction 59 and returns the resulting code.
        /// </summary>
        public int SavePresenceDetermination(Guid gNodeID, Guid gDClassID, 
                                             int determiner)
        {
            int nRetCode = 0;

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                59.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteAttributeString(Config.DET_STR,
                                               determiner.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            string strOut2 = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref strOut2);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }

        /// <summary>
        /// Saves attendance through transaction 56. The override flag, message, determiner and data
        /// payload are all attributes of one TRN element.
        /// </summary>
        public int SaveAttendanceDataSimple(Guid gNodeID, Guid gDClassID, 
                                            int iOverride, string message, 
                                            string dsXML, int determiner)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                56.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteAttributeString(Config.IOVR_STR,
                                               iOverride.ToString());
            // ToString is called on message, so message must not be null.
            sinSer.Writer.WriteAttributeString(Config.MSG_STR,
                                               message.ToString());
            sinSer.Writer.WriteAttributeString(Config.DET_STR,
                                               determiner.ToString());
            // dsXML travels as an attribute value. WriteAttributeString therefore escapes
            // characters such as < and quotation marks, and the text reads back unescaped when the
            // attribute is parsed.
            sinSer.Writer.WriteAttributeString(Config.DATA_STR, dsXML);
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }

        /// <summary>
        /// Loads the attendance rows for the record identified by gMCRID, through transaction 55,
        /// into dsData.
        /// </summary>
        public int GetAttendanceDataSimple(Guid gNodeID, Guid gDClassID, 
                                           Guid gMCRID, ref DataSet dsData)
        {
            int nRetCode = 0;
            string conErrorMessage = "";

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                55.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            // The record Guid is sent in its string form under the MID attribute name.
            sinSer.Writer.WriteAttributeString(Config.MID_STR,
                                               gMCRID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            try
            {
                //Get to this Element and read the rest
                outRes.Reader.Read();
                // Unlike GetSessionUsers, this checks that the node after the return code is DAT
                // before ReadXml starts from it.
                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                outRes.Reader.MoveToContent();
                dsData.ReadXml(outRes.Reader);
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Starts attendance with transaction 57 and returns the server's start time, including
        /// milliseconds, in dtstartTime.
        /// </summary>
        public int StartAttendanceAdvanced(Guid gNodeID, Guid gDClassID, 
                                           int iOverride, string message, 
                                           ref DateTime dtstartTime)
        {
            int nRetCode = 0;
            string conErrorMessage = "";
            // Stays 0 when the reply has no MS attribute, and AddMilliseconds then changes
            // nothing.
            int ms = 0;

            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                57.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            sinSer.Writer.WriteAttributeString(Config.IOVR_STR,
                                               iOverride.ToString());
            sinSer.Writer.WriteAttributeString(Config.MSG_STR,
                                               message.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            try
            {
                outRes.Reader.Read();
                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                // Example: DT of 2:03:04 PM and MS of 567 give 2:03:04.567 PM. The addition runs
                // after the loop, so DT and MS may arrive in either order.
                do
                {
                    switch (outRes.Reader.Name)
                    {
                        // The en-US default date-time format stops at whole seconds, so the
                        // fraction arrives separately in MS.
                        case Config.DT_STR:
                            // This time is parsed with en-US rules, and
                            // SaveAttendanceTickAdvanced writes this time with en-US formatting.
                            // Both ends must agree on the format for the round trip to work.
                            dtstartTime =
                                Convert.ToDateTime(outRes.Reader.Value, new CultureInfo("en-US"));
                            break;
                        case Config.MS_STR:
                            ms = Convert.ToInt32(outRes.Reader.Value);
                            break;
                    }
                }
                while (outRes.Reader.MoveToNextAttribute());
                //add ms to the original datetime
                dtstartTime = dtstartTime.AddMilliseconds(ms);
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }

        /// <summary>
        /// Records one attendance tick through transaction 58, sending the start time, the tick
        /// number and a data payload.
        /// </summary>
        public int SaveAttendanceTickAdvanced(Guid gNodeID, Guid gDClassID, 
                                              DateTime startTime, int tick, 
                                              string dsXML)
        {
            int nRetCode;
            string conErrorMessage = "";
            CultureInfo provider = new CultureInfo("en-US");
            
            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                58.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteAttributeString(Config.CID_STR,
                                               gDClassID.ToString());
            // ST is written in the en-US default format, which drops milliseconds, so MS carries
            // them separately. For a start at 2:03:04.567 PM, ST ends in "2:03:04 PM" and MS is
            // "567".
            sinSer.Writer.WriteAttributeString(Config.ST_STR,
                                               startTime.ToString(provider));
            sinSer.Writer.WriteAttributeString(Config.MS_STR,
                                               startTime.Millisecond.ToString());
            sinSer.Writer.WriteAttributeString(Config.TICK_STR, 
                                               tick.ToString());
            // The payload is an attribute value, so the writer escapes it in the same way as in
            // SaveAttendanceDataSimple.
            sinSer.Writer.WriteAttributeString(Config.DATA_STR, dsXML);
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }
            NordeDorTranReader outRes;
            outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            return nRetCode;
        }

        /// <summary>
        /// Fetches the HID and EID strings for a node through transaction 6100. Only the node Guid
        /// is sent, with no class ID.
        /// </summary>
        public int INTgetHostInfo(Guid gNodeID, ref string sHostID, ref string sEventID)
        {
            int nRetCode;
            string conErrorMessage = "";
            
            NordeDorTranWriter sinSer = new NordeDorTranWriter();
            sinSer.Writer.WriteStartElement(Config.NORDEDOR_STR);
            sinSer.Writer.WriteAttributeString(Config.REQ_STR, Config.SRV_STR);
            sinSer.Writer.WriteStartElement(Config.SRV_STR);
            sinSer.Writer.WriteAttributeString(Config.TRN_STR,
                6100.ToString());
            sinSer.Writer.WriteStartElement(Config.TRN_STR);
            sinSer.Writer.WriteAttributeString(Config.NID_STR,
                                               gNodeID.ToString());
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.WriteEndElement();
            sinSer.Writer.Flush();
            string strIn = "";
            nRetCode = http.SyncServerCall(sinSer.Out, ref strIn,
                                           ref conErrorMessage);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            NordeDorTranReader outRes = new NordeDorTranReader(strIn);
            nRetCode = GetRetCode(ref outRes);
            if (nRetCode != 0)
            {
                return nRetCode;
            }

            try
            {
                outRes.Reader.Read();
                if (outRes.Reader.Name != Config.DAT_STR)
                {
                    nRetCode = 900000017;
                    return nRetCode;
                }
                do
                {
                    switch (outRes.Reader.Name)
                    {
                        // Values are copied as raw strings with no conversion. A missing attribute
                        // leaves the caller's string unchanged.
                        case Config.HID_STR:
                            sHostID = outRes.Reader.Value;
                            break;
                        case Config.EID_STR:
                            sEventID = outRes.Reader.Value;
                            break;
                    }
                }
                while (outRes.Reader.MoveToNextAttribute());
            }
            catch (Exception e)
            {
                nRetCode = 900010014;
                Log.WriteFormatted("Error: " + nRetCode.ToString(),
                                   e.Message);
            }
            return nRetCode;
        }
    }
}
