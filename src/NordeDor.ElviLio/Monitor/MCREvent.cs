/*
 * Declares integer event codes for the monitor, and delegate signatures for handlers of
 * workstation changes, file-request retries with a by-reference retry flag, and a parameterless
 * ready notification.
 */
namespace NordeDor.ElviLio.Monitor
{
	using System;

	/// <summary>
	/// The codes are int constants on a struct rather than enum members, so they can be stored and
	/// compared as plain ints. Values run from 0 to 21 without gaps, so a new code should take the
	/// next unused number.
	/// </summary>
	public struct MCREventCode 
	{
		/// <summary>
		/// Zero is the default of an int, so an unset code reads as None.
		/// </summary>
		public const int None = 0;
		public const int WorkstationsUpdated = 1;
		public const int WorkstationAdded = 2;
		public const int MCRHasStopped = 3;
		public const int MessageHasArrived = 4;
        public const int StartMonitoring = 5;
        public const int StopMonitoring = 6;
        public const int PendingAttachRequest = 7;
        public const int StopService = 8;
        public const int RTDSStart = 9;
        public const int RTDSStop = 10;
        public const int RTDSFrameArrived = 11;
        public const int RTDSKeepAlive = 12;
        public const int WriteFileChunkToDisk = 13;
        public const int FileInstructionArrived = 14;
        public const int URLFilterPortListArrived = 15;
        public const int FileTransferUploadNotice = 16;
        public const int FileTransferDownloadNotice = 17;
        public const int FileTransferUploadError = 18;
        public const int ExpectedWorkstations = 19;
        public const int UrlGlobalWhitelistArrived = 20;
        public const int UrlGlobalAppWhitelistArrived = 21;
    }
	/// <summary>
	/// Represents the method the passed event handle.
	///  </summary>
	public delegate void WksChanged(object sender, System.EventArgs e);

	/// <summary>
	/// Represents the method the passed event handle.
	///  </summary>
	public delegate void MonitorFileRequestRetryEvent(ref bool bRetry, int InRetCode);

	/// <summary>
	/// Represents the method the passed event handle.
	///  </summary>
	public delegate void RCListReadyEvent();
}
