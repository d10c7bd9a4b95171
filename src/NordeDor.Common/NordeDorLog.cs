using System;
using System.Threading;
using System.IO;
using System.Globalization;
using System.Diagnostics;
using System.Collections.Generic;


namespace NordeDor.Common
{
	/// <summary>
	/// Summary description for NordeDorLog.
	/// </summary>	
	public class NordeDorLog
	{
		public string Message
		{
			get
			{
				return m_strMessage;
			}
		}

		/// Description		Gets or sets whether logging is enabled.
		public bool Logging
		{
			get
			{
				return m_Logging;
			}
			set
			{
				m_Logging = value;
			}
		}

		private string m_strMessage = "";
		private FileStream m_fs;
		private StreamWriter m_StreamWriter;

		///<summary>This variable is set if logging is enabled.</summary>
		///<value>Whether logging is turned on.</value>
		private bool m_Logging;

		///<summary>Path to Log File</summary>
		///<value>Path to Log File</value>
		///<remarks>This is used to send to the log calls</remarks>
		private string m_LogDirectory;

		///<summary>Path to IMG Files</summary>
		///<value>Path to IMG Files</value>
		///<remarks>This is used to cleanup the img directory</remarks>
		private string m_ImgDirectory;
		


		public NordeDorLog() : this(false, "DO NOT USE", true)
		{
		}

		//
		// We are doing the log file creation in the class constructor instead
		// of having a member function create the log file. First we don't know how
		// many instances of this class are being created and second if more than one instance
		// is created then this may be a thread safe issue. if this class is instantiated on the
		// managed side then there is no need for thread safe code; but making this class thread safe
		// is likely a plus.
		//

		public NordeDorLog(bool bLogging, string strTitle, bool bDisablePurging)
		{
			StartUpCode(bLogging, strTitle, null, bDisablePurging);
		}

		public NordeDorLog(bool bLogging, string strTitle, string strDirectory)
		{
			StartUpCode(bLogging, strTitle, strDirectory, true);
		}

		private void StartUpCode(bool bLogging, string strTitle, string strDirectory, bool bDisablePurging)
		{
			m_Logging = bLogging;

			if (strDirectory != null)
			{
				bDisablePurging = false;  //don't want to purging some target folder

				try
				{
					m_LogDirectory = strDirectory;

					// if directory does not exist create it.
					if (!Directory.Exists(m_LogDirectory))
					{
						Directory.CreateDirectory(m_LogDirectory);
						if (!Directory.Exists(m_LogDirectory))
						{
							m_Logging = false; //unable to create the log directory
							return;
						}
					}
				}
				catch (Exception ex)
				{
					m_strMessage = ex.Message;
					m_Logging = false;
					return;
				}
			}
			else
			{
				try
				{
					string strTemp;

					// Added this for TS Connect so that we get the TEMP folder for the User.
					strTemp = Environment.GetEnvironmentVariable("TEMP");

					if (strTemp == null)
					{
						strTemp = Environment.GetEnvironmentVariable("TMP");
					}
					if (strTemp == null)
					{
						m_Logging = false;
						bDisablePurging = true;
						return;
					}
					else
					{
						// use the user's TEMP/TMP directory
						strTemp += "\\NordeDor"; //using sub-directory for NordeDor

						// if directory does not exist create it.
						if (!Directory.Exists(strTemp))
						{
							Directory.CreateDirectory(strTemp);
						}
						m_LogDirectory = strTemp + "\\logs";

						// if directory does not exist create it,
						// since they are in the same directory we can't count on the log directory
						// existing just because the data directory was there.
						if (!Directory.Exists(m_LogDirectory))
						{
							Directory.CreateDirectory(m_LogDirectory);
						}

						// Changed this to grab any TEMP creating .img30 folder that might not be there.  This was not creating the
						// folder on some computers so all of the flip wireless image sharing was not working for NordeDor Backstage.
						m_ImgDirectory = m_ImgDirectory + strTemp + "\\img30";

						// if directory does not exist create it,
						// since they are in the same directory we can't count on the log directory
						// existing just because the data directory was there.
						if (!Directory.Exists(m_ImgDirectory))
						{
							Directory.CreateDirectory(m_ImgDirectory);
						}

						if (!bDisablePurging)
						{
							Thread workerImg = new Thread(CleanImgFolder);
							Thread workerDocs = new Thread(PurgeLogsFolder);

							// Give the thread a name, which is useful for debugging.
							workerImg.Name = "ImgFolderCleaning";
							workerDocs.Name = "LogsFolderPurging";

							// Start the thread.

							workerImg.Start();
							workerDocs.Start();
						}
					}
				}
				catch (Exception ex)
				{
					m_strMessage = ex.Message;
					m_Logging = false;
					return;
				}
			}

			Create(strTitle);
		}
		private long DirSize(DirectoryInfo d)
		{
			long nSize = 0;
			FileInfo[] fis = d.GetFiles();
			foreach (FileInfo fi in fis)
			{
				if (fi.Exists)
				{
					nSize += fi.Length;
				}
			}

			return nSize;
		}

		private void CleanImgFolder()
		{
			DirectoryInfo info = new DirectoryInfo(m_ImgDirectory);
			DirPurge(info);
		}

		private void PurgeLogsFolder()
		{

			DirectoryInfo info = new DirectoryInfo(m_LogDirectory);
			DirPurge(info);
		}

		private void DirPurge(DirectoryInfo dirInfo)
		{

			if (DirSize(dirInfo) > 10 * 1024 * 1024)
			{
				try
				{
					// I've changed to using LastAccessTime for purging logs and IMG30 files
					// because when you copy a file into a folder and maintain the original date
					// that file will be deleted on creation when the purging takes place... thus 
					// breaking a continuous history.
					FileInfo[] fi = dirInfo.GetFiles();
					foreach (FileInfo f in fi)
					{
						DateTime now = DateTime.Now;
						//Delete the targeted files that are that are more than 3 days old
						// Use LastAccessTime instead of CreationTime because some servers will backup and copy file to the logs
						// folder which will maintain the original creation time for that file.
						if (now.CompareTo(f.LastAccessTime.AddDays(3)) > 0)
						{
							f.Delete();
						}
					}
				}
				catch (Exception ex)
				{
					m_strMessage = ex.Message + "\n" + ex.StackTrace;
				}
			}

		}

		private void Create(string strTitle)
		{
			string path;

			path = m_LogDirectory;

			if (!path.EndsWith(@"\"))
			{
				path += @"\";
			}
			path = path + strTitle + DateTime.Now.ToString("yyyyMMdd_HHmmss", DateTimeFormatInfo.InvariantInfo) + ".log";

			try
			{
				m_fs = new FileStream(path, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite);
            }
			catch (Exception ex)
			{
				m_strMessage = ex.Message;
				m_Logging = false;
				return;
			}

			m_StreamWriter = new StreamWriter(m_fs);
		}

		public bool WriteError(string strInfo)
		{
			return WriteFormatted("ERROR: ", strInfo);
		}
		public bool WriteError(int nError, string strInfo)
		{
			return WriteFormatted("ERROR: " + Convert.ToString(nError), strInfo);
		}
		public bool WriteError(string strDestination, int nError, string strInfo)
		{
			return WriteFormatted("DEST: " + strDestination + " ERROR: " + Convert.ToString(nError), strInfo);
		}		

		public bool WriteException(Exception ex)
		{
			return WriteRaw(NordeDorDebugInfo.FormatInfoString("Message: " + ex.Message + Environment.NewLine +
                "Inner Exception: " + ex.InnerException + Environment.NewLine +
				"Stack Trace: " + ex.StackTrace, "EXCEPTION"), true);
		}
		public bool WriteException(Exception ex, int nError)
		{
			return WriteRaw(NordeDorDebugInfo.FormatInfoString("ErrorCode: " + nError + Environment.NewLine + 
				"Message: " + ex.Message + Environment.NewLine +
				"Inner Exception: " + ex.InnerException + Environment.NewLine +
				"Stack Trace: " + ex.StackTrace, "EXCEPTION"),true);
		}

		public bool WriteFormatted(string strTitle, string strInfo)
		{
			return WriteRaw(NordeDorDebugInfo.FormatInfoString(strInfo, strTitle));
		}

		public bool WriteRaw(string strInfo)
		{
			return WriteRaw(strInfo, false);
		}		
		public bool WriteRaw(string strInfo, bool bLogAllways)
		{
			//lock so that no one else can access the file asynchronously at the same time
			//must provide a synchronization mechanism when concurrent writing is required
			if (m_Logging || bLogAllways)
			{
				lock(this)
				{
					try 
					{
						m_StreamWriter.BaseStream.Seek(0, SeekOrigin.End);
						m_StreamWriter.Write(strInfo);
						m_StreamWriter.Flush();
					}
					catch (Exception ex)
					{
						m_strMessage = ex.Message;
						m_Logging = false;
					}
				}
			}
			return m_Logging;
		}

		public void CloseLog()
		{
			try
			{
				m_StreamWriter.Close();
			}
			catch 
			{
			}
		}
	}
}
