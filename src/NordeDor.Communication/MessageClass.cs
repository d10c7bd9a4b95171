/*
 * Builds XML requests for the server, sends each one through a shared TransportClass, and turns
 * the replies into int result codes and filled-in objects. Each request method writes a
 * NORDEDOR/SRV/TRN element tree whose SRV TRN attribute holds the numeric NordeDorReqSRV code,
 * calls SyncServerCall, and checks the reply with GetRetCode before reading any data. A result of
 * 0 means success; transport and server codes pass through unchanged, and a reply that fails to
 * parse gives 900010014. SignOn, RemoteAttach and ComCheck reset ServerVersion before calling, so
 * it reflects only the latest of those replies, while the feature flags keep whatever value was
 * last received.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Security.Cryptography;
using System.Data;
using NordeDor.Common;
using System.Threading;
using System.Security.Authentication;

namespace NordeDor.Communication
{
	/// <summary>
	/// Class to communicate with the server
    /// </summary>
    public partial class MessageClass
    {
		/// <summary>
		/// Every request in this class goes through this transport's SyncServerCall; it is set once
		/// by the constructor.
		/// </summary>
		private TransportClass http = null;


		/// <summary>
		/// These feature flags are set only from SignOn and RemoteAttach replies and are never
		/// reset, so a reply that leaves out the attribute keeps the earlier value.
		/// </summary>
		private bool m_bVision = false;
		private bool m_bMonitor = false;
		private bool m_bMonitorPlus = false;
        private bool m_bAudioCapture = false;
		/// <summary>
		/// Holds the dotted four-part version taken from the VRS attribute of the last SignOn,
		/// RemoteAttach or ComCheck reply; ServerVersionNumber turns it into an int.
		/// </summary>
		public string ServerVersion = "1.0.0.0";

        [Obsolete]
        public ClientCom com = null;
        /// <summary>
        /// Provides the client Version sent in several requests, the ShortName used by ComCheck,
        /// and the LoggingDefault that SignOn may update and save.
        /// </summary>
        public NordeDorSettings settings = null;

        #region constructors
        /// <summary>
        /// Chains to the two-argument constructor with a new TransportClass built from the same
        /// settings.
        /// </summary>
        public MessageClass(NordeDorSettings settingsIn)
            : this(settingsIn, new TransportClass(settingsIn))
        { }

        /// <summary>
        /// Lets a caller supply its own transport, for example one shared with other code.
        /// </summary>
        public MessageClass(NordeDorSettings settingsIn, TransportClass httpIn)
        {
            settings = settingsIn;

            http = httpIn;
        }
        #endregion


        #region Event sink stuff
        /// <summary>
        /// Backing delegate for NBSaveMsg; the add and remove accessors below replace it as a whole
        /// and never change it in place.
        /// </summary>
        private NBSaveMsgEventHandler NBSaveMsgEvent;
		public event NBSaveMsgEventHandler NBSaveMsg
		{
			 add {
                  // Lock-free subscribe: build the combined delegate from a snapshot, then publish
                  // it only if the field still holds that snapshot. If another thread changed the
                  // field in between, CompareExchange returns the newer value and the loop tries
                  // again from it, so no concurrent add is lost.
                  NBSaveMsgEventHandler handler = NBSaveMsgEvent;
				  NBSaveMsgEventHandler tmp;
	  
				  do {
				    tmp = handler;
				    NBSaveMsgEventHandler newValue = 
					(NBSaveMsgEventHandler) Delegate.Combine(tmp, value);
				    handler = Interlocked.CompareExchange(
					  ref NBSaveMsgEvent, newValue, tmp);
				  } while (handler != tmp);
				}

			remove {
				  // Same retry loop as add, using Delegate.Remove; removing a handler that is not
				  // subscribed leaves the delegate unchanged.
				  NBSaveMsgEventHandler handler = NBSaveMsgEvent;
				  NBSaveMsgEventHandler tmp;
	  
				  do {
				    tmp = handler;
				    NBSaveMsgEventHandler newValue =
					(NBSaveMsgEventHandler) Delegate.Remove(tmp, value);
				    handler = Interlocked.CompareExchange(
					  ref NBSaveMsgEvent, newValue, tmp);
				  } while (handler != tmp);
				}
		}
		public bool bVision
		{
			get{ return m_bVision; }
		}
		public bool bMonitor
		{
			get{ return m_bMonitor; }
		}
		public bool bMonitorPlus
		{
			get{ return m_bMonitorPlus; }
		}
		/// <summary>
		/// The only flag with a setter; SignOn sets it from AUC and RemoteAttach from ADC.
		/// </summary>
		public bool bAudioCapture
		{
			get{ return m_bAudioCapture;}

            set{ m_bAudioCapture = value;}
		}

		public int ServerVersionNumber
		{
			get
			{
				int nVersion = 0;
				try
				{
					string[] vals = this.ServerVersion.Split('.');
					for (int n = 0; n < 4; n++)
					{
						nVersion *= 100;
						nVersion += Convert.ToInt32(vals[n]);
					}
				}
				catch (Exception e)
				{
                    // Fewer than four parts (index out of range) or a part that is not a number
                    // lands here, and the result becomes 0, which is below both minimums.
                    Log.WriteException(e);
					nVersion = 0;
				}
				return nVersion;
			}

		}
		public void ResetVersion()
		{
			this.ServerVersion = "1.0.0.0";
		}
		public string FoundProxy
		{
			get
			{
				// Passes through the proxy address the transport recorded.
				return http.debug_foundProxyAddress;
			}
		}
		#endregion
		#region sink support

		protected virtual void OnNBSaveMsg(NBSaveMsgEventArgs e)
		{
			// Invokes every subscriber with this instance as sender; nothing happens when there
			// are none.
			if (NBSaveMsgEvent != null)
			{
				NBSaveMsgEvent(this, e);
			}
		}
		public void Advise(INBSaveEventSink del)
		{
			// Wraps the sink's HandleNBSaveEvent. Unadvise builds an equal delegate (same target
			// and method), so Delegate.Remove finds and removes it.
			NBSaveMsg += new NBSaveMsgEventHandler(del.HandleNBSaveEvent);
		}
		public void Unadvise(INBSaveEventSink del)
		{
			NBSaveMsg -= new NBSaveMsgEventHandler(del.HandleNBSaveEvent);
		}

    	#endregion

		public int SignUpClass(Guid gNodeID,	// our node ID
						Guid gClassID)			// GUID of class we are signing up for
		{
			// Uses the same request and reply steps as every call here: returns the transport code
			// if nonzero, otherwise the code from GetRetCode; no reply data is read.
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.SignUpClass).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());

			tw.Writer.WriteAttributeString("CID", gClassID.ToString());

			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			// Flush before tw.Out is handed to the transport, so the buffered writer output is
			// complete.
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}
		public int SignUpUser(string strInstShortName,	// institution to see up to
			string strUserID,							// user id to use for signup
			string strLastName,							// last name to use for signup
			string strFirstName,						// first name of user
			string strMiddle,							// middle name of user
			string strZField,							// password to use
			string strEmail,							// email address
			string strStudentID,						// student ID to use
			int nDUserTypeID)
		{
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.SignUpUser).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("SNM", strInstShortName);
			// The user ID is sent upper-cased here, while SignOn sends it lower-cased.
			tw.Writer.WriteAttributeString("UID", strUserID.ToUpper());
			// Only the GetHased form of the password goes into the request.
			tw.Writer.WriteAttributeString("PWD",NordeDorCrypto.GetHased(strZField));
			tw.Writer.WriteAttributeString("FSN", strFirstName);
			tw.Writer.WriteAttributeString("LSN", strLastName);
			tw.Writer.WriteAttributeString("MII", strMiddle);
			tw.Writer.WriteAttributeString("EMA", strEmail);
			tw.Writer.WriteAttributeString("SID", strStudentID);
			tw.Writer.WriteAttributeString("DUT", nDUserTypeID.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}
		public int ClassUserRemoteVerifyAdd(Guid gNodeID,	// our node ID
									Guid gClassID,			// GUID of the class we are signed up for
									Guid gRemoteNodeID,		// GUID of remote node to verify
									ref int nAction)					// returns the action to take (post verify or not)
		{
			// Besides the return code, reads the ACT attribute of the DAT element into nAction;
			// nAction keeps the caller's value when ACT is absent.
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.ClassUserRemoteVerifyAdd).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());

			tw.Writer.WriteAttributeString("CID", gClassID.ToString());
			tw.Writer.WriteAttributeString("RID", gRemoteNodeID.ToString());

			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				// Advances from where GetRetCode left the reader (tr is passed by ref) to the next
				// node, which must be the DAT element, or the call returns 900000017.
				tr.Reader.Read();
				if (tr.Reader.Name != "DAT")
				{
					nErrRet = 900000017;// bad format
					return nErrRet;
				}

				// The first pass sees the element itself, named DAT, which matches no case.
				// MoveToNextAttribute then steps to the first attribute and on through the rest,
				// returning false after the last. Unknown attributes are ignored.
				do // loop through all the attributes and get the values
				{
					switch(tr.Reader.Name)
					{
						case "ACT":
							nAction = Convert.ToInt32(tr.Reader.Value);
							break;
					}
				}
				while (tr.Reader.MoveToNextAttribute());
			}
			catch(Exception e)
			{
				// A non-numeric ACT value or a reader error ends up here; nAction may already have
				// been set before the failure.
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}

		/// <summary>
		/// Reads the reply body into the caller's DataSet. errorMessage and linkMessage are passed
		/// through untouched.
		/// </summary>
		public int GetDUserFieldInfo(string strShortName,	// institution short name
								ref DataSet dsData,	// returns the information
								ref string errorMessage,
								ref string linkMessage)
		{
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.GetDUserFieldInfo).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("SNM", strShortName);
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				// MoveToContent skips whitespace and similar nodes so that ReadXml starts on an
				// element. ReadXml adds to whatever dsData already holds, and a null dsData
				// throws, which becomes 900010014.
				tr.Reader.MoveToContent();
				// read the data in
				dsData.ReadXml(tr.Reader);
			}
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}

		public int SignOn(string strInstShortName,		// s/name of institution to signin to
			string strUserID,							// user ID
			string strPassword,							// password to use
			ref UserInfo info,							// user information to fill in
			bool bOverride,								// application calling this is run
			ref UserPreferences pref,
			ref string strMOD)
		{
			// Signs on and fills info, pref and strMOD from the reply. It also updates this
			// instance's version and feature flags and may save a new logging default to settings.
			int nErrRet = 0;
			string preferences = null;
			string strEKA = null;
			string outFld = null;
			byte[] thekey = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAA==");
			byte[] thesalt = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA=");
            // -1 stands for "no LGX received"; the logging update at the end skips -1.
            info.nLogging = -1;
			// Cleared so that a reply without VRS fails the 5.4 minimum below rather than keeping
			// an older server's version.
			ResetVersion();

			// Stored lower-cased before the request, so the UID sent and the fallback user ID both
			// use this form; a UID in the reply replaces it.
			info.strUserID = strUserID.ToLower();

			// encrypt the password to create the yfield
			try
			{
                // Produces the YFLD value from the password using the key and salt decoded above.
                // A nonzero result is returned as is, and an exception becomes 900008002; either
                // way nothing is sent.
                nErrRet = NordeDorCrypto.EncryptText(thekey, thesalt, strPassword, out outFld);
				if(0 != nErrRet)
					return nErrRet;
			}
			catch(Exception e)
			{
				nErrRet = 900008002;
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
				return nErrRet;
			}

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.SignOn).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("SNM", strInstShortName);
			tw.Writer.WriteAttributeString("UID", info.strUserID);
			tw.Writer.WriteAttributeString("PWD", NordeDorCrypto.GetHased(strPassword));
			tw.Writer.WriteAttributeString("YFLD", outFld);
			tw.Writer.WriteAttributeString("VRS", settings.Version);
			// bool.ToString gives "True" or "False".
			tw.Writer.WriteAttributeString("OVR", bOverride.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

      // check to see if the call succeeded
      NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// We should now have the values we need, fill'em in
			try
			{
				tr.Reader.Read();
				if (tr.Reader.Name != "DAT")
				{
					nErrRet = 900000017;// bad format
					return nErrRet;
				}

				do // loop through all the attributes and get the values
				{
					switch(tr.Reader.Name)
					{
						case "NID":
							info.gNodeID = new Guid(tr.Reader.Value);
							break;
						case "UID":
							info.strUserID = tr.Reader.Value;
							break;
						case "FSN":
							info.strFirstName = tr.Reader.Value;
							break;
						case "LSN":
							info.strLastName = tr.Reader.Value;
							break;
						case "MII":
							info.strMiddleName = tr.Reader.Value;
							break;
						case "DUT":
							info.nDUserTypeID = Convert.ToInt32(tr.Reader.Value);
							break;
						case "MCP":
							// MCP is parsed as an integer first, so "0" means false and any other
							// number means true; RemoteAttach parses MCP directly as
							// "True"/"False".
							info.bMustChangePassword = Convert.ToBoolean(Convert.ToInt32(tr.Reader.Value));
							break;
						case "MOD":
							strMOD = tr.Reader.Value;
							break;
						case "LKV":
							m_bVision = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "LKM":
							m_bMonitor = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "VRS":
							ServerVersion = tr.Reader.Value;
							break;
						case "AUT":
							info.nAuthType = Convert.ToInt32(tr.Reader.Value);
							break;
						case "MED":
							info.nMediaType = Convert.ToInt32(tr.Reader.Value);
							break;
						case "AUM":
							info.bAllowMedia = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "AUC":
							m_bAudioCapture = Convert.ToBoolean(tr.Reader.Value);
							break;
                        case "LGX":
                            info.nLogging = Convert.ToInt32(tr.Reader.Value);
                            break;
						case "MOP":
							m_bMonitorPlus = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "ATK":
							info.gAuthToken = new Guid(tr.Reader.Value);
							break;
					}
				}
				while (tr.Reader.MoveToNextAttribute());

				if (ServerVersionNumber < 5040000 )
				{
					nErrRet = 900010094;
					info = new UserInfo();
					info.gNodeID = System.Guid.NewGuid();
					return nErrRet;
				}

				//Set preferences

				tr.Reader.Read();
				// A reply without a PREFERENCES element ends the call here with 0. This return,
				// like the version return above, also skips the logging-default update below.
				if (tr.Reader.Name != "PREFERENCES")
					return nErrRet;
                try
                {
                    // A failure while reading the preferences XML is logged and treated as empty,
                    // so pref keeps the caller's value and the sign-on still succeeds.
                    preferences = tr.Reader.ReadInnerXml().ToString();

                }
                catch (Exception e)
                {
                    Log.WriteError("Received Bad data for preferences, resetting");
                    Log.WriteException(e);
                    preferences = "";
                }
                if (preferences != "")
                        pref = UserPreferences.Load(preferences);

            }
			catch(Exception e)
			{
				// Reached when a GUID, number or boolean in the reply does not parse, among other
				// failures. Fields already read keep their new values, and the logging step below
				// still runs.
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

            try
            {
                // Saves only a real, changed value: LGX must have arrived (not -1) and must differ
                // from the current default. A failed Save is logged and does not change the
                // result.
                if (info.nLogging != settings.LoggingDefault && info.nLogging != -1)
                {
                    settings.LoggingDefault = info.nLogging;
                    settings.Save();
                }
            }
            catch (Exception e)
            {
                Log.WriteError("Error saving the default logging setting from the server");
                Log.WriteException(e);
            }

			return nErrRet;
		}

		/// <summary>
		/// Sends our node ID and client version. On success it returns the RID and UID attributes
		/// through the ref parameters, each of which keeps its caller value when absent.
		/// </summary>
		public int RemoteAuthenticate(Guid gNodeID,
			ref Guid gRemoteNodeID,
			ref string strUserID)
		{
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.RemoteAuthenticate).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("VRS", settings.Version);
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				if (tr.Reader.Name != "DAT")
				{
					nErrRet = 900000017;// bad format
					return nErrRet;
				}

				do // loop through all the attributes and get the values
				{
					switch(tr.Reader.Name)
					{
						case "RID":
							gRemoteNodeID = new Guid(tr.Reader.Value);
							break;
						case "UID":
							strUserID = tr.Reader.Value;
							break;
					}
				}
				while (tr.Reader.MoveToNextAttribute());
			}
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}

		/// <summary>
		/// Re-attaches the node in info.gNodeID and fills info, pref and strMOD much like SignOn.
		/// There is no version minimum, and audio capture comes from ADC rather than AUC.
		/// </summary>
		public int RemoteAttach(ref UserInfo info,
			ref UserPreferences pref,
			ref string strMOD)
		{
			int nErrRet = 0;
			string strEKA = "";
            string preferences = "";
			// Makes ServerVersion reflect only this reply, as in SignOn.
			ResetVersion();
			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.RemoteAttach).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("VRS", settings.Version);
			tw.Writer.WriteAttributeString("NID", info.gNodeID.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				if (tr.Reader.Name != "DAT")
				{
					nErrRet = 900000017;// bad format
					return nErrRet;
				}

				do // loop through all the attributes and get the values
				{
					switch(tr.Reader.Name)
					{
						case "NID":
							info.gNodeID = new Guid(tr.Reader.Value);
							break;
						case "FSN":
							info.strFirstName = tr.Reader.Value;
							break;
						case "LSN":
							info.strLastName = tr.Reader.Value;
							break;
						case "MII":
							info.strMiddleName = tr.Reader.Value;
							break;
						case "DUT":
							info.nDUserTypeID = Convert.ToInt32(tr.Reader.Value);
							break;
						case "UID":
							info.strUserID = tr.Reader.Value;
							break;
						case "MOD":
							strMOD = tr.Reader.Value;
							break;
						case "MCP":
							info.bMustChangePassword = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "LKV":
							m_bVision = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "LKM":
							m_bMonitor = Convert.ToBoolean(tr.Reader.Value);
							break;
						case "VRS":
							ServerVersion = tr.Reader.Value;
							break;
						case "ADC":
							m_bAudioCapture = Convert.ToBoolean(tr.Reader.Value);
							break;
					}
				}
				while (tr.Reader.MoveToNextAttribute());

				tr.Reader.Read();
				if (tr.Reader.Name != "PREFERENCES")
					return nErrRet;

				// Unlike SignOn, a failure here is not handled separately; the outer catch turns
				// it into 900010014.
				preferences = tr.Reader.ReadInnerXml();

                if (preferences != "")
                        pref = UserPreferences.Load(preferences);

            }
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}

		public int SignOff(Guid gNodeID, UserPreferences prefs, bool clearUser=true)
		{
			int nErrRet = 0;
			string strEKA = "";
			string preferences = "";

			// make sure that the current NordeDorUser is cleared.  It is completely dirty
			if(clearUser)
			{
				// Runs before the server call, so the local user is cleared even if the sign-off
				// request then fails.
				NordeDorUser user = new NordeDorUser();
				user.Clear();
			}

			if (prefs != null)
			{
				// Serialized before writing, because the result is inserted with WriteRaw, which
				// does no escaping; it must already be well-formed XML. A null prefs sends an
				// empty PREFERENCES element.
				preferences = prefs.Serialize();
			}

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.SignOff).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("VRS", settings.Version);
			tw.Writer.WriteStartElement("PREFERENCES");
			if (preferences != "")
			{
				tw.Writer.WriteRaw(preferences); 
			}
			tw.Writer.WriteEndElement();//PREFERENCES
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR

			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}

		/// <summary>
		/// Checks that the server answers and is at least version 5.0.0.0. It sends
		/// settings.ShortName and the client version and stores the server's VRS in ServerVersion.
		/// </summary>
		public int ComCheck()
		{
			int nErrRet = 0;
			string strEKA = "";
			// write the request
			ResetVersion();
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.ComCheck).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("SNM", settings.ShortName);
			tw.Writer.WriteAttributeString("VRS", settings.Version);
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				if (tr.Reader.Name != "DAT")
				{
					// A reply without DAT returns 0 here and so skips the version check below.
					return nErrRet;
				}

				do // loop through all the attributes and get the values
				{
					switch(tr.Reader.Name)
					{
						case "VRS":
							ServerVersion = tr.Reader.Value;
							break;
						default:
							break;
					}
				}
				while (tr.Reader.MoveToNextAttribute());
			}
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteError(nErrRet, e.Message);
			}

			if(ServerVersionNumber < 5000000)  // the server is older than the client)
			{

				nErrRet = 900010060;
			}
			return nErrRet;
		}

		public int ChangePassword(Guid gNodeID,
			string OldPassword,
			string NewPassword)
		{
			int nErrRet = 0;
			string strEKA = "";

			// encrypt the passwords to create the yfields
			string yfld;
			// Uses the EncryptText overload without a key and salt. It runs outside any try block,
			// so an exception here reaches the caller, while a nonzero result is returned before
			// anything is sent.
			nErrRet = NordeDorCrypto.EncryptText(OldPassword, out yfld);
			if(0 != nErrRet)
				return nErrRet;

			string yfldchg;
			nErrRet = NordeDorCrypto.EncryptText(NewPassword, out yfldchg);
			if(0 != nErrRet)
				return nErrRet;

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.ChangePassword).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			// Each password is sent twice: in GetHased form (OPW, NPW) and in encrypted form (OPY,
			// NPY).
			tw.Writer.WriteAttributeString("OPW",NordeDorCrypto.GetHased(OldPassword));
			tw.Writer.WriteAttributeString("NPW", NordeDorCrypto.GetHased(NewPassword));
			tw.Writer.WriteAttributeString("OPY", yfld);
			tw.Writer.WriteAttributeString("NPY", yfldchg);
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}

		/// <summary>
		/// Sends node and class IDs; only the result code is returned.
		/// </summary>
		public int MultipleChoiceClear(Guid gNodeID,
			Guid gClassID)
		{
			int nErrRet = 0;
			string strEKA = "";

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.MultipleChoiceClear).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("CID", gClassID.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}

		public int MultipleChoiceVote(Guid gNodeID,
											Guid gClassID,
											string strVote)
		{
			int nErrRet = 0;
			string strEKA = "";

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.MultipleChoiceVote).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("CID", gClassID.ToString());
			// strVote is written unchanged as the VOT attribute; the writer escapes it as
			// attribute text.
			tw.Writer.WriteAttributeString("VOT", strVote);
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			return nErrRet;
		}

		/// <summary>
		/// Like GetDUserFieldInfo, this merges the reply body into ds with ReadXml, and any read
		/// failure becomes 900010014.
		/// </summary>
		public int MultipleChoiceTally(Guid gNodeID,
											Guid gClassID,
											ref DataSet ds)
		{
			int nErrRet = 0;
			string strEKA = "";

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.MultipleChoiceTally).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("CID", gClassID.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				tr.Reader.MoveToContent();
				ds.ReadXml(tr.Reader);
			}
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}

		/// <summary>
		/// Same request and reading steps as MultipleChoiceTally; only the NordeDorReqSRV code
		/// differs.
		/// </summary>
		public int MultipleChoiceIndividual(Guid gNodeID,
			Guid gClassID,
			ref DataSet ds)
		{
			int nErrRet = 0;
			string strEKA = "";

			// write the request
			NordeDorTranWriter tw = new NordeDorTranWriter();
			tw.Writer.WriteStartElement("NORDEDOR");
			tw.Writer.WriteAttributeString("REQ", "SRV");
			tw.Writer.WriteStartElement("SRV");
			tw.Writer.WriteAttributeString("TRN", ((int)NordeDorReqSRV.MultipleChoiceIndividual).ToString());
			tw.Writer.WriteStartElement("TRN");
			tw.Writer.WriteAttributeString("NID", gNodeID.ToString());
			tw.Writer.WriteAttributeString("CID", gClassID.ToString());
			tw.Writer.WriteEndElement();//TRN
			tw.Writer.WriteEndElement();//SRV
			tw.Writer.WriteEndElement();//NORDEDOR
			tw.Writer.Flush();

			// call the server
			string strRead = "";
			nErrRet = http.SyncServerCall(tw.Out, ref strRead, ref strEKA);
			if(0 != nErrRet)
				return nErrRet;

			// check to see if the call succeeded
            NordeDorTranReader tr = new NordeDorTranReader(strRead);
			nErrRet = GetRetCode(ref tr);
			if(0 != nErrRet)
				return nErrRet;

			// get at the attributes
			try
			{
				tr.Reader.Read();
				tr.Reader.MoveToContent();
				ds.ReadXml(tr.Reader);
			}
			catch(Exception e)
			{
				nErrRet = 900010014;// bad format from server
                Log.WriteFormatted("Error: " + nErrRet.ToString(), e.Message);
			}

			return nErrRet;
		}
	}
}
