using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Management;
using NordeDor.Interop;
using NordeDor.Common;


namespace NordeDor.ElviLio.Media
{
	/// <summary>
	/// Summary description for IntAudio.
	/// </summary>
	public class IntAudio : IMediaControl
	{
		private Process iexplorer=null;
		private bool isSender=false;
		private IMediaEvent cs;
		private string strHostURL = string.Empty;
		private string strParticipantURL = string.Empty;
		private string strHostId = string.Empty;
		private string strEventId = string.Empty;
		string iexplorerPath = string.Empty;

		/// <summary>
		/// Check and put together the relevant paths and other information
		/// </summary>
		public IntAudio()
		{
			// location of iexplore.exe
			iexplorerPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
			// Uses the Program Files folder of the running process, so a 32-bit process gets the
			// 32-bit browser folder on 64-bit Windows.
			iexplorerPath += @"\Internet Explorer\iexplore.exe";
			Advise(new IMediaEvent(onStatusChange));
		}


		/// <summary>
		/// Call SrvConTests GetInstConfig to get the host and participant urls
		/// </summary>
		/// <returns></returns>
		public int GetInstConfig()
		{
			return ServerConnection.srv.INTGetInstConfig(ServerConnection.NodeID, ref strHostURL, ref strParticipantURL);
		}


		/// <summary>
		/// Simple method to abstract the work of launching a Listener.
		/// </summary>
		/// <returns></returns>
		public int StartListener(Guid sessionid, ref string sAppName)
		{
			sAppName = "";
			// Any earlier browser is closed first, because only one process is tracked at a time.
			killRunning();
			int iResult = 0;
			try 
			{
				iResult = ServerConnection.srv.INTgetParticipantInfo(ServerConnection.NodeID,sessionid,ref strEventId);
				if(iResult != 0) return iResult;
				// strParticipantURL comes from GetInstConfig and must contain {0}, which is filled
				// with the event id; call GetInstConfig first.
				string URL = string.Format(strParticipantURL,strEventId);
				iexplorer = Process.Start(new ProcessStartInfo(iexplorerPath,URL));
				// A start that reuses an existing browser can return null; then the role flag is
				// left as it was.
				if(iexplorer != null) 
				{
					isSender = false;
				}
			}
			catch (Win32Exception w32ex) 
			{
				Log.WriteException(w32ex);
				iResult = 900020005;
			}
			catch (Exception e)
			{
				Log.WriteException(e);
				iResult = 900020005;
			}
			return iResult;
		
		}

		/// <summary>
		/// Simple method to abstract the work of launching a Sender.
		/// </summary>
		/// <returns></returns>
		public int StartSender(Guid sessionid, ref string sAppName)
		{	
			sAppName = "";
			killRunning();
			int iResult = 0;
			try 
			{
				iResult = ServerConnection.srv.INTgetHostInfo(ServerConnection.NodeID, ref strHostId, ref strEventId);
				if(iResult != 0) return iResult;
				// strHostURL takes {0} as the host id and {1} as the event id.
				string URL = string.Format(strHostURL,strHostId,strEventId);
				iexplorer = Process.Start(new ProcessStartInfo(iexplorerPath,URL));
				if(iexplorer != null) 
				{
					isSender = true;
				}
			}
			catch (Win32Exception w32ex) 
			{
				Log.WriteException(w32ex);
				iResult = 900020005;
			}
			catch (Exception e)
			{
				Log.WriteException(e);
				iResult = 900020005;
			}
			return iResult;
		
		}

		/// <summary>
		/// close the client-specific window of int_audio
		/// </summary>
		/// <returns></returns>
		public int StopListener()
		{
			int iResult = 0;
			try 
			{
				// Throws on a null process; that is caught below as an error code, not raised to
				// the caller.
				if (!iexplorer.CloseMainWindow()) iexplorer.Kill();
				iexplorer.Close();
			}
			catch (Win32Exception w32ex)
			{
				Log.WriteException(w32ex);
				iResult = 900020002;
			}
			catch (InvalidOperationException) 
			{
				iResult = 900020002;
			}
			catch (SystemException stex) 
			{
				Log.WriteException(stex);
				iResult = 900020002;
			}
			catch (Exception e) 
			{
				Log.WriteException(e);
				iResult = 900020002;
			}
			finally 
			{
				iexplorer = null;
			}
		
			isSender = false;
			return iResult;
		}

		public int StopSender()
		{
			// Host and participant both run in one tracked browser process, so stopping either one
			// is the same operation.
			return StopListener();
		}

		/// <summary>
		/// advise the handler
		/// </summary>
		public void Advise(IMediaEvent handler)
		{
			// Adds the handler to any already subscribed, unlike FlashAudio, which replaces them.
			this.StatusChange += handler;
		}
		/// <summary>
		/// unadvise the handler
		/// </summary>
		public void UnAdvise(IMediaEvent handler)
		{
			this.StatusChange -= handler;
		}
		public void BringToFront()
		{
		}

		public event IMediaEvent StatusChange
		{
			add { cs += value; }
			remove { cs -= value; }
		}
		/// <summary>
		/// Called when the stream goes to onStatusChanged
		/// </summary>
		/// <param name="status"></param>
		private void onStatusChange(bool status)
		{
			// nothing at the moment
		}

		/// <summary>
		/// Kill the running process of iexplorer
		/// </summary>
		private void killRunning()
		{
			try
			{
				if(iexplorer != null) 
				{
					if (!iexplorer.HasExited) 
					{
						if (IsHost) 
						{
							StopSender();
						} 
						else 
						{
							StopListener();
						}
					} 
					else 
					{
						iexplorer.Close();
						iexplorer = null;
					}
				}
			}
			catch (InvalidOperationException e) 
			{
				Log.WriteException(e);
			} 
			catch (Win32Exception e)
			{
				
				Log.WriteException(e);
			}
			catch (Exception e) 
			{
				Log.WriteException(e);
			}
		}

		public bool IsRunning
		{
			get 
			{
				try
				{
					if (iexplorer == null) 
					{
						return false;
					}
					return (!iexplorer.HasExited);
				}
				catch (Exception e)
				{
					Log.WriteException(e);
					return false;
				}
			}
		}

		public bool IsHost
		{
			get { return isSender; }
		}
	}
}
