/*
 * Moves one audio file between a local path and the server in fixed-size chunks called nuggets, on
 * a background thread, reporting progress, errors and completion through AudioEvent. For a
 * download, the Guid constructor builds a temp .wma path, and GetFile asks the server for the
 * size, then starts RetrieveAudio. For an upload, the metadata constructor is used and UploadFile
 * starts UploadToServer. Both workers retry without limit while a call returns a communication
 * error, and both stop when Cancel sets the shared flag.
 */
using System;
using System.IO;
using System.Threading;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
	public class AudioFile
	{
		public event NordeDorAudioEvent AudioEvent;
		/// <summary>
		/// Called from the worker threads, so handlers run on the transfer thread.
		/// </summary>
		public void RaiseAudioEvent(AudioEventData o)
		{ if (AudioEvent != null) { AudioEvent(o); } }		
		
		
		public bool DoesExist
		{ get { return File.Exists(m_fileName); } }
		/// <summary>
		/// Follows the exists flag rather than the disk: an empty string comes back while the flag
		/// is false, even though the path is already filled in.
		/// </summary>
		public string FileName
		{  get { if (exists) { return m_fileName; } return string.Empty; } }

		public AudioFile()
		{
			bitrate  = 0;
			sampleRate  = 0;
			audioFormat = string.Empty;
			nuggetSize = 0;
			exists = false;
			
			
		}
		
		/// <summary>
		/// Upload constructor. cSize is in kilobytes, so 64 gives 65536-byte nuggets. exists is set
		/// without checking the disk; UploadToServer checks it itself.
		/// </summary>
		public AudioFile(string fName, int cSize, string type, int audioBitrate, int sr, Guid cID, Guid aID)
		{
			m_fileName = fName;
			exists = true;
			nuggetSize = cSize*1024;
			audioFormat = type;
			bitrate = audioBitrate;
			sampleRate = sr;
			classID = cID;
			audioID = aID;
		}
		
		//AudioFile for download
		public AudioFile(System.Guid aID)
		{
			// The path is TEMP plus NordeDor\Audio\ plus the ID with .wma. exists ends true only
			// when that file is already present.
			exists = false;
			audioID = aID;
			// When the folder has to be created, the file name is appended before the method
			// returns.
			m_fileName = Environment.GetEnvironmentVariable("TEMP") +"\\NordeDor\\Audio\\";
			if (!Directory.Exists(m_fileName))
			{
				Directory.CreateDirectory(m_fileName);
				exists = false; 
				m_fileName += aID.ToString()+".wma";
				return;
			}
			m_fileName += aID.ToString()+".wma";
			if (File.Exists(m_fileName))
			{ exists = true; return; }
			exists = false;
			
		}
		
		/// <summary>
		/// Read by the worker loops between calls and cleared nowhere in this class, so later
		/// transfers on this instance also stop at their first check.
		/// </summary>
		public void Cancel()
		{ cancelTransfer = true; }
		
		public int GetFile()
		{
			int retVal = 0;
			int size = 0;
			// The worker's loop compares size with the nugget index, so it counts nuggets, not
			// bytes. The method returns once the thread starts; a non-zero code means no thread
			// was started.
			retVal = ServerConnection.srv.DoesAudioExist(ServerConnection.User.gNodeID,audioID, ref size);
			if (retVal == 0) {
			ParameterizedThreadStart st = new ParameterizedThreadStart(RetrieveAudio);
			transferThread = new Thread(st);
			transferThread.Name = "Audio Retrieval Thread";
			transferThread.Priority = ThreadPriority.BelowNormal;
			transferThread.Start(size);
			}
			return retVal;
		}
		
		public void UploadFile()
		{
			ThreadStart st = new ThreadStart(UploadToServer);
			transferThread = new Thread(st);
			transferThread.Name = "Audio Upload Thread";
			transferThread.Priority = ThreadPriority.Normal;
			transferThread.Start();
		}
		
		private void RetrieveAudio(object data)
		{
			int retVal = 0;
			AudioEventData aed;
			int dataLength = Convert.ToInt32(data);
			FileStream fStream = null;
			BinaryWriter strmWriter = null;
			DateTime transferStart  = DateTime.Now;
			// Data is written to a ".part" file and copied to the final name only when the stream
			// is closed in finally, so a reader never sees a half-written file under the final
			// name.
			string tempFName = m_fileName+".part";
			bool completed = false;
			int[] nRate = new int[4];
			try
			{
				fStream = new FileStream(tempFName,FileMode.Create,FileAccess.Write);
				strmWriter = new BinaryWriter(fStream);
				byte[] nugData = null;
				// The loop steps by this public field, which is also the count asked for per call.
				numNuggetsRequested = 1;
				for (int i = 0; i < dataLength && !cancelTransfer ; i += numNuggetsRequested)
				{
					DateTime start = DateTime.Now;
					do
					{
						// On the first pass retVal is 0, so the Error event fires only before a
						// retry and reports the failed code. Retries have no delay.
						if (Errors.IsCommunicationError(retVal))
						{
							aed = new AudioEventData();
							aed.EventType = AudioEventCode.Error;
							aed.data = retVal;
							RaiseAudioEvent(aed);
						}
						retVal = ServerConnection.srv.GetAudioNugget(ServerConnection.User.gNodeID, audioID,i,numNuggetsRequested,ref nugData);
					}
					while  (Errors.IsCommunicationError(retVal) && !cancelTransfer); 

					
					TimeSpan tSpan = DateTime.Now.Subtract(start);
					// A cancel during failing retries leaves the communication error in retVal, so
					// the else branch reports it as an Error.
					if (retVal == 0)
					{						
						string averageMs = string.Empty;
						// nRate holds the last four call times in ms. Until four are stored, empty
						// slots are 0, so with a step of one the sum is divided by i+1: 120 ms and
						// 80 ms at i=1 give 200/2 = 100.
						nRate[i%4] = (int)tSpan.TotalMilliseconds;
						try
						{
							if (i < 4)
							{
								int n = (nRate[0] + nRate[1] + nRate[2] + nRate[3]) / (i+1) ;
								averageMs = n.ToString();
							}
							else
							{
								int n = (nRate[0] + nRate[1] + nRate[2] + nRate[3]) / 4;
								averageMs = n.ToString();
							}
						}
						catch (Exception exc)
						{
							Log.WriteException(exc);
							averageMs = "100";
						}
							
						strmWriter.Write(nugData, 0,nugData.Length);
						aed = new AudioEventData();
						aed.EventType = AudioEventCode.NuggetDownloaded;
						// Data has the form total:step:average, e.g. 40:1:100.
						aed.data = dataLength.ToString()+":"+numNuggetsRequested.ToString()+":"+averageMs;
						RaiseAudioEvent(aed);
					}
					else
					{
						// Nulling the streams makes finally skip both copy and delete, and the
						// non-zero retVal blocks FileDownloaded.
						strmWriter.Close();
						fStream.Close();
						fStream.Dispose();
						fStream = null;
						strmWriter = null;
						if (File.Exists(tempFName))
						{ File.Delete(tempFName); }
						aed = new AudioEventData();
						aed.EventType = AudioEventCode.Error;
						aed.data = retVal;
						RaiseAudioEvent(aed);
						return;
					}
				}
				// A cancel after a success leaves completed false, so finally deletes the partial
				// file.
				if (retVal == 0 && !cancelTransfer)
				{
					exists = true;
					completed = true;
				}
			}
			catch(Exception excp)
			{
				aed = new AudioEventData();
				aed.EventType = AudioEventCode.Exception;
				aed.data = retVal.ToString()+":"+excp.ToString();
				RaiseAudioEvent(aed);
				Log.WriteException(excp);
			}
			finally
			{
				if (strmWriter != null)
				{ strmWriter.Flush(); strmWriter.Close(); }
				if (fStream != null)
				{ 
					fStream.Close();
					fStream.Dispose(); 
					// Only a completed download is copied to the final name, replacing any
					// existing file; cancellation and exceptions delete the partial file.
					if (!completed)
					{ if (File.Exists(tempFName)) { File.Delete(tempFName); } }
					else
					{
						FileInfo tempFile = new FileInfo(tempFName);
						tempFile.CopyTo(m_fileName, true);
						tempFile.Delete();
					}
				}
				
				// Data here is the whole transfer time in milliseconds as a double, unlike the
				// string data of the nugget events.
				if (retVal == 0 && exists && File.Exists(m_fileName))
				{ 
					aed = new AudioEventData();
					aed.EventType = AudioEventCode.FileDownloaded;
					TimeSpan tSpan = DateTime.Now.Subtract(transferStart);
					aed.data = tSpan.TotalMilliseconds;
					RaiseAudioEvent(aed);
				}
				GC.Collect();
			}
		}
		
		private void UploadToServer()
		{
			int retVal = 0;
			AudioEventData aed;
			FileStream fStream = null;
			BinaryReader strmReader = null;
			bool errorRaised = false;
			DateTime transferStart  = DateTime.Now;
			int[] nRate = new int[4];
			
			try
			{
				FileInfo fileInfo = new FileInfo(m_fileName);
				if (fileInfo.Exists)
				{
					// Convert.ToInt32 throws for files over int.MaxValue bytes, ending in the
					// Exception event.
					int dataLength = Convert.ToInt32(fileInfo.Length);
					double numNuggDouble = Convert.ToDouble(dataLength) / Convert.ToDouble(nuggetSize);
					// Rounds up: 150000 bytes in 65536-byte nuggets gives 2.29, so 3 nuggets, the
					// last 18928 bytes. With nuggetSize 0 from the default constructor the
					// division gives infinity or NaN and Convert.ToInt32 throws.
					int nNuggets = Convert.ToInt32(Math.Ceiling(numNuggDouble));
					fStream = new FileStream(m_fileName,FileMode.Open,FileAccess.Read);
					strmReader = new BinaryReader(fStream);
				
					do
					{
						if (Errors.IsCommunicationError(retVal))
						{
							aed = new AudioEventData();
							aed.EventType = AudioEventCode.Error;
							aed.data = retVal;
							RaiseAudioEvent(aed);
						}
						// When the server object is null the call is skipped and a fixed non-zero
						// code is taken as its result.
						retVal = (ServerConnection.srv != null) ? ServerConnection.srv.StartAudioSave(ServerConnection.User.gNodeID, classID, audioID, audioFormat, bitrate, nNuggets, nuggetSize, dataLength) : 900000102;
					}
					while(Errors.IsCommunicationError(retVal) && !cancelTransfer);
					
					if (retVal == 0 && !cancelTransfer)
					{
						for (int j = 0 ; j < nNuggets && !cancelTransfer; j++)
						{
							byte[] nugData = strmReader.ReadBytes(nuggetSize);
							// The pause comes before start is taken, so it is left out of the
							// reported average.
							Thread.Sleep(100);
							DateTime start = DateTime.Now;
							do
							{
								if (Errors.IsCommunicationError(retVal))
								{
									aed = new AudioEventData();
									aed.EventType = AudioEventCode.Error;
									aed.data = retVal;
									RaiseAudioEvent(aed);
								}
								retVal = (ServerConnection.srv != null) ? ServerConnection.srv.SaveAudioNugget(ServerConnection.User.gNodeID, audioID, ref nugData, j, nNuggets, nuggetSize) : 900000102;
							}
							while  (Errors.IsCommunicationError(retVal) && !cancelTransfer); 
							
							TimeSpan tSpan = DateTime.Now.Subtract(start);
							if (!cancelTransfer)
							{
								if (retVal == 0)
								{						
									string data = string.Empty;
									nRate[j%4] = (int)tSpan.TotalMilliseconds;
									try
									{
										if (j < 4)
										{
											data = ((nRate[0] + nRate[1] + nRate[2] + nRate[3]) / (j+1)).ToString();
										}
										else
										{
											data = ((nRate[0] + nRate[1] + nRate[2] + nRate[3]) / 4 ).ToString();
										}
									}
									catch (Exception exc)
									{
										Log.WriteException(exc);
										data = "100";
									}
									aed = new AudioEventData();
									aed.EventType = AudioEventCode.NuggetUploaded;
									aed.data = nNuggets.ToString()+":"+data;
									RaiseAudioEvent(aed);
								}
								else
								{
									aed = new AudioEventData();
									aed.EventType = AudioEventCode.Error;
									aed.data = retVal;
									RaiseAudioEvent(aed);
									// Keeps the final check from raising the same error again.
									errorRaised = true;
									break;
								}
							}
						}
					}
					// A cancel gets no closing event. If StartAudioSave failed, the nugget loop
					// never ran and this branch raises the only Error.
					if (!cancelTransfer)
					{
						if (retVal == 0)
						{ 
							aed = new AudioEventData();
							aed.EventType = AudioEventCode.FileUploaded;
							TimeSpan tSpan = DateTime.Now.Subtract(transferStart);
							aed.data = tSpan.TotalMilliseconds;
							RaiseAudioEvent(aed);
						}
						else if (!errorRaised)
						{
							aed = new AudioEventData();
							aed.EventType = AudioEventCode.Error;
							aed.data = retVal;
							RaiseAudioEvent(aed);    
						}
					}
				}
				else
				{
					// Clearing exists makes FileName return an empty string.
					exists = false;
					retVal = 900001009;
					aed = new AudioEventData();
					aed.EventType = AudioEventCode.Error;
					aed.data = retVal;
					RaiseAudioEvent(aed); 
				}
			}
			catch(Exception excp)
			{
				aed = new AudioEventData();
				aed.EventType = AudioEventCode.Exception;
				aed.data = retVal.ToString()+":"+excp.ToString();
				RaiseAudioEvent(aed);
				Log.WriteException(excp);
			}
			finally
			{
				if (strmReader != null)
				{ strmReader.Close(); }
				if (fStream != null)
				{ 
					fStream.Close();
					fStream.Dispose(); 
				}
				GC.Collect();
			}
		}		
	
	
		private string m_fileName;
		private int bitrate;
		private int sampleRate;
		private int nuggetSize;
		private string audioFormat;
		private bool exists;
		private bool cancelTransfer;
		private Thread transferThread;
		private System.Guid audioID;
		private System.Guid classID;
		/// <summary>
		/// Reset to 1 at each download start; a change while RetrieveAudio runs alters its step.
		/// </summary>
		public int numNuggetsRequested;
	}
}
