using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Threading;
using System.Management;
using NordeDor.Interop;
using NordeDor.Common;


namespace NordeDor.ElviLio.Media
{
	/// <summary>
	/// Summary description for Flash_AudioControl.
	/// </summary>
	public class FlashAudio : IMediaControl
	{
		/// <summary>
		/// Names kept for the helper executables; launches below use the NordeDorSender.exe and
		/// NordeDorReceiver.exe file names instead.
		/// </summary>
		private const string SENDER = "dyknowsender.exe";
		private const string RECEIVER = "dyknowreceiver.exe";

		private string strServerURL = String.Empty;
		private string strNordeDorPath = string.Empty;
		private string strCommonAppPath = string.Empty;
		private string strCommonAppPathAudio = string.Empty;
		private Process audioHandler = null;
		private string strBaseKey = @"SOFTWARE\NordeDor";
		private bool isSender = false;
		private Thread thrRunCheck = null;
		private IMediaEvent cr;


		/// <summary>
		/// Check and put together the relevant paths and other information
		/// </summary>
		public FlashAudio()
		{
			// Each lookup failure is logged and swallowed, so a failed step leaves its path as an
			// empty string and the object is still built.
			try 
			{
				GetNordeDorLocation();
				GetCommonAppPathAudio();
				GetCommonAppPath();
			} 
			catch (Exception e)
			{
				Log.WriteException(e);
			}
			// A do-nothing handler is installed first so that cr is never null when
			// launchExecutable or the run check raises a status change.
			Advise(new IMediaEvent(onStatusChange));
		}


		/// <summary>
		/// Call SrvConTests GetInstConfig to get the flash audio url
		/// </summary>
		/// <returns></returns>
		public int GetInstConfig()
		{
			// Fills strServerURL, which launchExecutable later writes into the FMS attribute with
			// "/nordedor" appended.
			return ServerConnection.srv.FlaGetInstConfig(ServerConnection.NodeID, ref strServerURL);
		}


		/// <summary>
		/// Simple method to abstract the work of launching a Listener.
		/// </summary>
		/// <returns></returns>
		public int StartListener(Guid sessionid, ref string sAppName) 
		{
			sAppName = "NordeDor Audio Receiver";
			isSender = false;
			return launchExecutable("NordeDorReceiver.exe");
		}

		/// <summary>
		/// Simple method to abstract the work of launching a Sender.
		/// </summary>
		/// <returns></returns>
		public int StartSender(Guid sessionid, ref string sAppName)
		{
			sAppName = "NordeDor Audio Broadcaster";
			int iResult = launchExecutable("NordeDorSender.exe");
			isSender = (iResult == 0);
			return iResult;
		}

		/// <summary>
		/// StopListener terminates the executable that is started to listen to audio.
		/// </summary>
		/// <returns></returns>
		public int StopListener()
		{
			return stopExecutable();
		}

		/// <summary>
		/// StopSender terminates the executable that is started to send audio.
		/// </summary>
		/// <returns></returns>
		public int StopSender()
		{
			return stopExecutable();
		}

		public bool IsHost
		{
			get { return isSender; }
		}

		public bool IsRunning
		{
			get 
			{
				try
				{
					// No process has been launched or it was already stopped; the check reports
					// false rather than throwing.
					if (audioHandler == null) 
					{
						return false;
					}
					// HasExited can throw if the Process object was closed, so any exception here
					// is treated as not running.
					return (!audioHandler.HasExited);
				}
				catch (Exception e)
				{
					Log.WriteException(e);
					return false;
				}
			}
		}

		public void Advise(IMediaEvent handler)
		{
			this.cr = handler;
		}

		/// <summary>
		/// Unadvised the handler
		/// </summary>
		public void UnAdvise(IMediaEvent handler)
		{
			// Resets to the single do-nothing handler and drops every subscriber, not just the one
			// passed in, so cr stays non-null.
			this.cr = new IMediaEvent(onStatusChange);
		}
		public void BringToFront()
		{
			try
			{
				// Throws if no process has been launched; the exception is caught and logged
				// below.
				IntPtr hwndFD = audioHandler.MainWindowHandle;

				if (hwndFD != (IntPtr)0)
				{
					// SWP_NOSIZE | SWP_NOMOVE, so the window keeps its position and size.
					uint winCall = 0x0001|0x0002;

					// set always on top
					Win32.SetWindowPos(hwndFD, new IntPtr(-1), 0, 0, 0, 0, winCall);

					// bring window to the top
					Win32.BringWindowToTop(hwndFD);
				}
			}
			catch (Exception err)
			{
				Log.WriteFormatted("Flash Audio Error", "Exception in Bring to front call.");
				Log.WriteException(err);
			}
		}

		public event IMediaEvent StatusChange
		{
			add { cr += value; }
			remove { cr -= value; }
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
		/// Get the NordeDor client location
		/// </summary>
		private void GetNordeDorLocation()
		{
			HTTPRegistry.OpenKey(strBaseKey);
			string location = "";
			location = HTTPRegistry.GetRegEntString("ClientLocation",strBaseKey);
			// With no ClientLocation entry the path stays empty, and sourceFile becomes just the
			// bare executable name.
			if(location.Length > 0)
			{
				// Adds a separator before the Client folder. Example: "C:\App" becomes
				// "C:\App\Client\".
				if(!location.EndsWith("\\")) location += "\\";
				location += "Client\\";	
				strNordeDorPath = location;
			}			
		}

		/// <summary>
		/// Get the path for the audio files in Common App Data
		/// </summary>
		private void GetCommonAppPathAudio()
		{
			string commonAppData = string.Empty;
			// location for the common data folder
			commonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData); ;
			commonAppData += "\\NordeDor\\Audio\\";
			strCommonAppPathAudio = commonAppData;
		}

		/// <summary>
		/// Get the path for nordedor files in Common App Data
		/// </summary>
		private void GetCommonAppPath()
		{
			string commonAppData = string.Empty;
			// location for the common data folder
			commonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData); ;
			commonAppData += "\\NordeDor\\";
			strCommonAppPath = commonAppData;
		}

		/// <summary>
		/// Kill the running flash audio process
		/// </summary>
		private void killRunning()
		{
			try
			{
				if(audioHandler != null) 
				{
					if (!audioHandler.HasExited) 
					{
						// Stopping also aborts the run-check thread and clears the PID file, which
						// a plain Kill would not do.
						if (this.IsHost) 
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
						// The process already exited, so only its handle is released before a new
						// launch replaces it.
						audioHandler.Close();
						audioHandler = null;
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

		private int launchExecutable(string sExeName) 
		{
			Wow64RedirectionBlocker redirectionBlock = null;
			try 
			{	
				// Keeps 32-bit file system redirection off during the file checks, copy and
				// launch; it is turned back on in the outer finally.
				redirectionBlock = new Wow64RedirectionBlocker();	// block the file-system redirection

				//kill any leftover executables
				killRunning();

				// result codes
				int iResult = 0;
			
				// this program is located under the NordeDor client installation (HKCU)
				string sourceFile = strNordeDorPath + sExeName;
				// where the file is copied to for execution
				string exeNameWithPath = strCommonAppPathAudio + sExeName;


				// write out configuration file
				XmlTextWriter xmlw = null;
				FileStream fout = null;
				try 
				{
					if (!Directory.Exists(strCommonAppPathAudio)) 
					{
						Directory.CreateDirectory(strCommonAppPathAudio);
					}
					// write dmcfg.dat file to common app data folder
					fout = new FileStream(strCommonAppPathAudio + "dmcfg.dat", FileMode.Create, FileAccess.Write, FileShare.ReadWrite);
					// open the xml writer	
					xmlw = new XmlTextWriter(fout, System.Text.Encoding.Default);
					// write the dmcfg elements
					xmlw.WriteStartElement("NORDEDOR");
					// NID, SRV and FMS are written before the helper starts, so it reads the
					// current node, connection string and audio server URL.
					xmlw.WriteAttributeString("NID", ServerConnection.NodeID.ToString());
					xmlw.WriteAttributeString("SRV", ServerConnection.DKSet.ConnectionString);
					xmlw.WriteAttributeString("FMS", strServerURL+"/nordedor");
					xmlw.WriteEndElement();
					// Close here flushes the XML before the file is used; the second Close in
					// finally only runs after an error.
					xmlw.Close();		
				} 
				catch (Exception fex) 
				{
					iResult = 900020029;
					Log.WriteFormatted("Flash Audio", "Error creating configuration file.");
					Log.WriteException(fex, iResult);
					return iResult;
				}
				finally 
				{
					if (xmlw != null) xmlw.Close();
				}

				try 
				{
					// The helper is copied from the client install into common application data
					// and run from there, not from the install folder.
					if (!File.Exists(sourceFile)) 
					{
						iResult = 900020028;
						Log.WriteError(iResult, "Error trying to find the program "+sExeName+".");
						return iResult;
					}

					// copy executable to nordedor common data
					File.Copy(sourceFile,exeNameWithPath,true);
					
				} 
				catch (Exception fex) 
				{
					iResult = 900020031;
					Log.WriteFormatted("Flash Audio", "Error copying "+sExeName+" to Common App Data.");
					Log.WriteException(fex, iResult);
					return iResult;
				}

				//launch broadcast app
				try 
				{
					ProcessStartInfo psi = new ProcessStartInfo();
					psi.CreateNoWindow = false;
					psi.FileName = exeNameWithPath;
					psi.Arguments ="";
					// UseShellExecute must be false so FileName is run as an executable path with
					// no shell lookup.
					psi.UseShellExecute = false;
					psi.WindowStyle = ProcessWindowStyle.Normal;
					audioHandler = Process.Start(psi);
				}
				catch (Exception launchEx) 
				{
					iResult = 900020030;
					Log.WriteFormatted("Flash Audio", "Error starting "+sExeName+" from Common App Data.");
					Log.WriteException(launchEx, iResult);
					// Process.Start either returns or throws, so this cleanup only applies to a
					// process handle left over from an earlier launch.
					if(audioHandler!=null)
					{
						if(!audioHandler.HasExited)
						{
							audioHandler.Kill();
							audioHandler.Close();
							audioHandler = null;
						}
					}
					return iResult;
				}
			
				if (iResult == 0) 
				{	
					// alert listeners that we've launched the audio element
					cr(true);
				
					StartRunCheckThread();
					// write our PID into a file for cleanup later
					WritePID(audioHandler.Id.ToString());
				}
				return iResult;
			} 
			finally 
			{
				if (redirectionBlock != null) redirectionBlock.Dispose();			// unblock the file-system
			}
		}

		private void RunCheckThreadLoop() 
		{
			try 
			{
				// Polls every 10 ms; once the process exits, listeners get false.
				while (IsRunning)
				{
					Thread.Sleep(10);
				}
			
				cr(false);
			}
			catch (ThreadAbortException) 
			{
				// stopExecutable aborts this thread on purpose, so the abort is cancelled and no
				// false status is sent for a deliberate stop.
				Thread.ResetAbort();
			}
		}

		private void StartRunCheckThread() 
		{			
			thrRunCheck = new Thread(new ThreadStart(RunCheckThreadLoop));
			thrRunCheck.Start();
		}

		/// <summary>
		/// Stop the currently running executable
		/// </summary>
		/// <returns></returns>
		private int stopExecutable() 
		{
			int iResult = 0;
			
			// kill the thread that's checking the run state of broadcast
			try 
			{
				if (thrRunCheck != null)
				{
					// The thread is aborted before the process is closed, so a deliberate stop
					// does not raise a false status change.
					thrRunCheck.Abort();
				}
			} 
			catch (Exception) {}
		
		
			try 
			{
				// Asks the helper to close its window first and only kills it if no close message
				// could be sent.
				if (!audioHandler.CloseMainWindow()) audioHandler.Kill();
				audioHandler.Close();
			}
			catch (Win32Exception w32ex)
			{
				Log.WriteException(w32ex);
				iResult = 900020002;
			}
			catch (InvalidOperationException) 
			{
				// Thrown when audioHandler is null or already exited, so stopping twice returns
				// the error code without logging.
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
				// Cleared even on failure, so IsRunning reports false afterwards.
				audioHandler = null;
			}
		
			// A single space marks "no PID"; GetPID treats it as 0.
			WritePID(" ");
			// Stopping always returns to the listener role, so IsHost is false until something
			// sets isSender again.
			isSender = false;
			return iResult;
		}

		/// <summary>
		/// Write out the PID value
		/// </summary>
		/// <param name="PID"></param>
		private void WritePID(string PID)
		{
			StreamWriter fsw = null;
			FileStream fs = null;
			try
			{	
				// CreateDirectory does nothing if the folder exists, so the PID file can be
				// written on first use.
				Directory.CreateDirectory(strCommonAppPath);
				fs = new FileStream(strCommonAppPath+"pidlist", FileMode.Create, FileAccess.Write);	
				fsw = new StreamWriter(fs);
				fsw.WriteLine(PID);
			}
			catch (Exception e)
			{
				Log.WriteFormatted("Flash Audio", "Error clearing PID File... non-fatal error.");
				Log.WriteException(e);
			}
			finally 
			{
				if (fsw != null) fsw.Close();
			}
		}

		/// <summary>
		/// Retrieve the PID for our dk broadcast. Sets 0 if it is not available.
		/// </summary>
		/// <param name="PID"></param>
		private void GetPID(ref int PID)
		{
			FileStream fs = null;
			StreamReader sr = null;

			// Stays 0 if the file is missing, empty or unreadable; every error is logged and
			// ignored.
			PID = 0;

			try
			{
				// If the file does not exist log and return.
				fs = new FileStream(strCommonAppPath + "pidlist", FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
				sr = new StreamReader(fs);
				
				string read = sr.ReadLine();
				
				// If the PID is not empty or " ", then convert it to a PID
				if(read != string.Empty && read != " ")
				{
					PID = Convert.ToInt32(read); 
				}
			}
			catch (Exception e)
			{
				Log.WriteFormatted("Flash Audio", "Error clearing PID File... non-fatal error.");
				Log.WriteException(e);
			}
			finally 
			{
				if (sr != null) sr.Close();
			}
		}
	}
}
