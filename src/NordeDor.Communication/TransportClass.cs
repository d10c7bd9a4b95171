using System;
using System.Net;
using System.IO;
using System.Globalization;

using NordeDor.Common;

namespace NordeDor.Communication
{
	public class TransportClass
	{
		#region Constructors

		public TransportClass(NordeDorSettings settingsIn)
		{
			comSettings = settingsIn;

			try
			{
				//prints stuff
				Log.WriteFormatted("Server:       ", comSettings.Server);			//the server and port
				Log.WriteFormatted("Shortname:    ", comSettings.ShortName);		//the shortname
				Log.WriteFormatted("Port:         ", comSettings.Port.ToString());
				Log.WriteFormatted("SSL:          ", comSettings.SSL.ToString());
                Log.WriteFormatted("Logging:      ", comSettings.Logging.ToString());
				//prints proxy type
				Log.WriteFormatted("ProxySetting: ", ProxySettings.Display(comSettings.ProxySetting));

				// ProxySetting 2 means a proxy address was entered by hand; it is built once here
				// and given to every request.
				if ( comSettings.ProxySetting == 2 )		//if we enter a proxy manually
				{
					//make a new proxy (that remembers your Windows credentials)
					Proxy			= new WebProxy(comSettings.ProxyAddress);									
					Proxy.Credentials	= CredentialCache.DefaultCredentials;
					Log.WriteFormatted("ProxyAddress: ", Proxy.Address.AbsoluteUri );
				}

				if( comSettings.Server.Equals( String.Empty ) == false )
				{
                    try
                    {
                        // This lookup is for logging only; a failure is logged and does not stop
                        // construction.
                        System.Net.IPAddress[] IPs = System.Net.Dns.GetHostAddresses( comSettings.Server );
                        foreach( System.Net.IPAddress ip in IPs )
                        {
                            Log.WriteFormatted("Server IP:    ", ip.ToString() );
                        }

                    }
                    catch(Exception e )
                    {
                        Log.WriteError( "Cannot retrieve server IP Address" );
                        Log.WriteException( e );
                    }
				}


            }//end try
            catch (Exception e)
            {
                Log.WriteException(e);
                // If any setup step throws, for example when the proxy address is invalid, the
                // proxy mode falls back to 0 so requests do not use a half-built proxy.
                comSettings.ProxySetting = 0;
            }
        }//end constructor

		#endregion

		public virtual int SyncServerCall( string strOut, ref string strIn, int nMaxTries )
		{
            // A timeout of 0 falls back to the 20-second default in SyncServerCallInt.
            return SyncServerCall(strOut, ref strIn, nMaxTries, 0 );
		}

        public int SyncServerCall( string strOut, ref string strIn, int nMaxTries, int nMilliTimeOut)
        {
            //attempts nMaxTries of calling SyncServerCallInt, each time with an increasing backoff

            int nRetCode = 0;
            int nCount = 0;                         //count number of tries
            bool bKeepTrying = true;
            int nWaitTimeInMilliSec = 0;		//the sec to wait between each try
            int nDoubleTimerInMilliSec = 0;		//the sec to wait for the *2 criterion to be completed

            do
            {
                if( nCount > 0 )
                {
                    string strRetry = "COMMUNICATION ERROR DETECTED; READY FOR RETRY #";
                    strRetry += nCount;
                    strRetry += "; TIME ELAPSED: ";
                    // Each wait tick is 100 ms, so ticks * 100 / 1000 gives seconds; 50 ticks are
                    // logged as 5 seconds.
                    strRetry += (nWaitTimeInMilliSec) * 100 / 1000;					//How many sec have passed
                    strRetry += " SECONDS";
                    Log.WriteError( nRetCode, strRetry);
                }

                // Reset only after the message above, so the log reports the wait before this
                // retry.
                nWaitTimeInMilliSec = 0;
                nRetCode = SyncServerCallInt( strOut, ref strIn, nMilliTimeOut);

                if (Errors.IsCommunicationError(nRetCode))
                {
                    // The wait grows linearly with the attempt number: 50 * (n + 1) ticks of 100
                    // ms, which is 5 s after the first failure, 10 s after the second, and so on.
                    // The wait also happens after the last failed attempt.
                    nDoubleTimerInMilliSec = 5 * (nCount + 1) * 10;		//$$max times delay (seconds)*100 (hundredth of second) * 10 for loops

                    while( bKeepTrying)
                    {
                        if (nWaitTimeInMilliSec >= nDoubleTimerInMilliSec )
                        {
                            break;
                        }

                        //sleep for small intervals
                        SleepEx( 100, ref bKeepTrying );
                        // One tick counts one 100 ms SleepEx call, not one millisecond, whatever
                        // the variable name says.
                        ++nWaitTimeInMilliSec;
                    }
                }
                ++nCount;
            } while (nCount < nMaxTries && Errors.IsCommunicationError(nRetCode));

            return nRetCode;
        }


		//***Begin Communication Calls***

		public virtual int SyncServerCall ( string strOut, ref string strIn, ref string strNotUsed )
		{
            return SyncServerCallInt(strOut, ref strIn, 0);
		}

        // public can be called with nMilliTimeOut = 0, then use default.
        private int SyncServerCallInt(string strOut, ref string strIn, int nMilliTimeOut)
        {
            //send a synchronous http call to server
            int nRetCode = 0;
            // Cleared before sending, so a failed call never hands back a partial or earlier
            // reply.
            strIn = String.Empty;		//partial results are never OK so clear contents
            Stream StreamRequest = null;


            // Any value outside 20 s to 300 s, including 0 and negatives, becomes 20000 ms.
            if( nMilliTimeOut < 20000 || nMilliTimeOut > 300000)
            {
                nMilliTimeOut = 20000;		//if time out not specified for this call use default;
            }

            HttpWebRequest myReq = null;
            try
            {
                myReq = (HttpWebRequest)WebRequest.Create(comSettings.ConnectionString);
                // All requests share a named connection group so that a timeout can reset just
                // this group, as in the Timeout case.
                myReq.ConnectionGroupName = m_ConnectionGroupName;
                myReq.ContentType = "text/XML";
                myReq.Method = "POST";
                myReq.Timeout = nMilliTimeOut;
                myReq.ReadWriteTimeout = nMilliTimeOut;

                if (2 == comSettings.ProxySetting) // If a proxy address is set up from Global Options
                {
                    // Use the proxy set up from Global Options on all calls from a NordeDor application
                    myReq.Proxy = Proxy;
                }
                else
                {
                    // Auto-proxy detection runs only on the first call. bFirstCall is cleared
                    // after it, and also in both catch blocks, so a failed first call does not
                    // repeat the check.
                    if (bFirstCall == true)
                    {
                        // Check for proxies just once up front, not on every call out to instructor
                        bAutoProxy = false;
                        try
                        {
                            Uri uri = new Uri(comSettings.ConnectionString);
                            // Yes, I tried it with HttpWebRequest.GetSystemWebProxy();
                            // It only retrieves Manual system proxies, not auto detected
                            // system proxies. Server components can not detect system
                            // auto proxy settings. Our native client sniffs out auto proxy
                            // settings and uses it.
                            if (myReq.Proxy.GetProxy(uri).AbsoluteUri != comSettings.ConnectionString)
                            {
                                bAutoProxy = true;  // Found one
                            }
                        }
                        catch (Exception e)
                        {
                            Log.WriteFormatted("Auto Proxy Lookup Failed", e.Message);
                        }
                    }

                    // If we found an auto proxy decide that we use the System Proxy
                    // (This is important so that you can use the .NET remote object).
                    if (bAutoProxy == true)
                    {
                        // Only override proxy authentication, if an auto proxy is detected
                        myReq.Proxy.Credentials = CredentialCache.DefaultCredentials;
                    }


                }	//if settings = default use base and overwrite

                // The diagnostic logging below runs once, on the same first call as the detection
                // above.
                if (bFirstCall == true)
                {
                    bFirstCall = false;
                    if (myReq.Proxy == null)
                    {
                        Log.WriteFormatted("DEBUG PROXY SERVER", "null");
                    }
                    else
                    {
                        try
                        {
                            Uri uri = new Uri(comSettings.ConnectionString);

                            string p1 = myReq.Proxy.GetProxy(uri).AbsoluteUri;
                            if (uri.AbsoluteUri != p1)
                            {
                                // Recorded only when the proxy differs from the target, so it
                                // stays null for a direct connection.
                                debug_foundProxyAddress = p1;
                            }

                            Log.WriteFormatted("DEBUG PROXY TOSTRING", myReq.Proxy.ToString());
                            Log.WriteFormatted("DEBUG PROXY BYPASS", myReq.Proxy.IsBypassed(uri).ToString());
                            Log.WriteFormatted("DEBUG PROXY SERVER PATH", p1);
                            Log.WriteFormatted("DEBUG PROXY TYPE", myReq.Proxy.GetType().ToString());
                            if (myReq.Proxy.Credentials == null)
                            {
                                Log.WriteFormatted("DEBUG CREDENTIALS", "null");
                            }
                            else
                            {
                                Log.WriteFormatted("DEBUG CREDENTIALS", myReq.Proxy.Credentials.ToString());
                            }

                        }
                        catch (Exception e)
                        {
                            Log.WriteFormatted("DEBUG ERROR", e.Message);
                        }
                    }
                }	//if proxy settings then overwrite

                // Content length is counted in UTF-8 bytes, not characters, to match the default
                // encoding of StreamWriter, which is UTF-8 without a byte order mark. A different
                // writer encoding would send a body that disagrees with this length.
                myReq.ContentLength = System.Text.Encoding.UTF8.GetByteCount(strOut);

                StreamRequest = myReq.GetRequestStream();
                StreamWriter swr = new StreamWriter(StreamRequest);
                swr.Write(strOut);
                // Closing the writer flushes the body; the request stream must be complete before
                // GetResponse is called.
                swr.Close();
                StreamRequest.Close();

                Log.WriteFormatted("SENT TO SERVER", myReq.ContentLength + " bytes");

                using (HttpWebResponse myResp = (HttpWebResponse)myReq.GetResponse())
                using (StreamReader streamResp = new StreamReader(myResp.GetResponseStream()))
                {
                    strIn = streamResp.ReadToEnd();
                    Log.WriteFormatted("RECEIVED FROM SERVER", strIn);

                    streamResp.Close();
                    myResp.Close();
                }

            }//end try
            catch (WebException e)
            {
                bFirstCall = false;

                switch (e.Status)
                {
                    case WebExceptionStatus.ConnectFailure:
                        nRetCode = 900001100;
                        break;

                    case WebExceptionStatus.ConnectionClosed:
                        nRetCode = 900001101;
                        break;

                    case WebExceptionStatus.KeepAliveFailure:
                        nRetCode = 900001102;
                        break;

                    case WebExceptionStatus.MessageLengthLimitExceeded:
                        nRetCode = 900001103;
                        break;

                    case WebExceptionStatus.NameResolutionFailure:
                        nRetCode = 900001104;
                        break;

                    case WebExceptionStatus.Pending:
                        nRetCode = 900001105;
                        break;

                    case WebExceptionStatus.ProtocolError:
                        // A protocol error is split further by its message text, so this matching
                        // relies on English exception messages.
                        if (e.Message.ToLower().IndexOf("proxy authentication") != -1)
                        {
                            nRetCode = 900001170;
                        }
                        else if (e.Message.ToLower().IndexOf("bad gateway") != -1)
                        {
                            nRetCode = 900001171;
                        }
                        else
                        {
                            nRetCode = 900001106;
                        }
                        break;

                    case WebExceptionStatus.ProxyNameResolutionFailure:
                        nRetCode = 900001107;
                        break;

                    case WebExceptionStatus.ReceiveFailure:
                        nRetCode = 900001108;
                        break;

                    case WebExceptionStatus.RequestCanceled:
                        nRetCode = 900001109;
                        break;

                    case WebExceptionStatus.SecureChannelFailure:
                        nRetCode = 900001110;
                        break;

                    case WebExceptionStatus.SendFailure:
                        nRetCode = 900001111;
                        break;

                    case WebExceptionStatus.ServerProtocolViolation:
                        nRetCode = 900001112;
                        break;

                    case WebExceptionStatus.Success:
                        nRetCode = 900001113;
                        break;

                    case WebExceptionStatus.Timeout:
                        nRetCode = 900001114;

                        // A connection group can end up in a faulty state after a read
                        // timeout, so that following calls keep failing. In that case the
                        // connection pool is reset. The pool can be shared with other
                        // connections in the same AppDomain, so the group gets its own name
                        // and is only reset if it has been idle longer than the limit.
                        if (myReq != null && myReq.ServicePoint != null)
                        {
                            DateTime cDT = DateTime.Now;
                            // The group is reset only if it has been idle longer than
                            // m_nMaxIdleLimitInSecsForConnectionPool (45 s) before now; a group
                            // used more recently is left alone.
                            if (cDT.CompareTo(myReq.ServicePoint.IdleSince.AddSeconds(m_nMaxIdleLimitInSecsForConnectionPool)) > 0)
                            {
                                if (true == myReq.ServicePoint.CloseConnectionGroup(m_ConnectionGroupName))
                                {
                                    Log.WriteFormatted("SyncServerCallInt()", String.Format("Resetting connection group: {0}. Last Active: {1}", m_ConnectionGroupName, myReq.ServicePoint.IdleSince.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)));
                                }
                                else
                                {
                                    Log.WriteFormatted("SyncServerCallInt()", String.Format("Failed to reset connection group: {0}. Last Active: {1}", m_ConnectionGroupName, myReq.ServicePoint.IdleSince.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)));
                                }
                            }
                        }

                        break;

                    case WebExceptionStatus.TrustFailure:
                        nRetCode = 900001115;
                        break;

                    case WebExceptionStatus.UnknownError:
                        nRetCode = 900001116;
                        break;

                    default:
                        nRetCode = 900000000;
                        break;
                }

                Log.WriteError("Attempted to send: " + System.Text.Encoding.UTF8.GetByteCount(strOut) + " bytes");
                Log.WriteError( e.Message + " (InternalError: "+e.Status.ToString()+")" );

                if (e.Response != null)
                {
                    e.Response.Close();
                }

            }//end catch
            catch (Exception e)
            {
                bFirstCall = false;
                nRetCode = 900000004;
                Log.WriteError("Attempted to send: " + System.Text.Encoding.UTF8.GetByteCount(strOut) + " bytes");
                Log.WriteException(e, nRetCode);
            }
            finally
            {
                if (StreamRequest != null)
                {
                    try
                    {
                        StreamRequest.Close();
                    }
                    catch (Exception)
                    {
                    }
                }
                if (myReq != null)
                {
                    myReq = null;
                }
            }
            return ( nRetCode );
        }

        //sleep for milliseconds
        private void SleepEx( int nMilliseconds, ref bool bKeepTrying)
        {
            // The sleep is split into 10 ms slices so that clearing bKeepTrying can end it early;
            // 100 ms gives 10 slices.
            int nLoops = nMilliseconds /10;
            int nLoopCount = 0;

            // Short waits of up to 10 ms are not split and cannot be interrupted.
            if( nMilliseconds < 11 )
            {
                System.Threading.Thread.Sleep( nMilliseconds);
                return;
            }

            while(bKeepTrying==true && nLoopCount < nLoops )
            {
                ++nLoopCount;
                System.Threading.Thread.Sleep(10);


            }
            return;

        }

        //***End Communication Calls***
        private bool bFirstCall = true;
        private string m_ConnectionGroupName = "NordeDor";
        private int m_nMaxIdleLimitInSecsForConnectionPool = 45; // Spoil the connection pool/group if it has been idle too long when a read times out. See the comment in the "Timeout" switch case statement
        
		#region Private Members
		private NordeDorSettings comSettings;
		private WebProxy Proxy		;
        private bool bAutoProxy;
        public string debug_foundProxyAddress;

		#endregion
	}
}
