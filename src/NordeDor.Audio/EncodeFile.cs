using System;


using Microsoft.Expression.Encoder.Live;

namespace NordeDor.Audio
{
    /// <summary>
    /// Holds the same identity and error state as AudioCapture, but recording does nothing yet.
    /// </summary>
    public class EncodeFile
    {
        // Encoding job, 
        private LiveJob encodingJob;	
      
        // for audio file manip
        private int codec;
        private int format;
        private string m_fileName;
        private string tempDir;	
      
        // Unique ID created for the incoming audio file.
        private Guid m_UniqueID;
        //for error checking
        private bool m_failed;
        private Exception m_exception;
        //used instead of the non-static version m_exception for constructors. Will overwrite if an error occurs.
        private static Exception m_sharedException = null;

        public Guid AudioID
        {
            get { return m_UniqueID; }
            set { m_UniqueID = value; }
        }

        public string FileName
        {
            get { return m_fileName; }
        }

        public bool Success
        {
            get { return !m_failed; }
        }

        public Exception ex
        {
            get { return m_exception; }
        }

        /// <summary>
        /// The job is created eagerly; a creation failure is reported through Success and ex.
        /// </summary>
        public EncodeFile(Guid audioID)
        {
            m_UniqueID = audioID;
            TryCreateNewEncoder();
        }


        private void TryCreateNewEncoder()
        {
            try
            {
                encodingJob = new LiveJob();
            }
            catch (Exception e)
            {
                m_failed = true;
                m_exception = e;
                Common.Log.WriteException(e);
            }
        }

        /// <summary>
        /// Mute output?
        /// </summary>
        public bool Mute { get; set; }

        #region Audio Device Controls

        /// <summary>
        /// Always returns 0 and ignores the device, so success here does not mean any audio was
        /// recorded.
        /// </summary>
        public int Start(string recordingDevice)
        {
            //return 0 if success, 900000xxx if failure.
            int retValue = 0;
            if (encodingJob == null)
            {
                TryCreateNewEncoder();
            }
            return retValue;
        }

        public void Stop()
        {
            if (encodingJob != null)
            {
                encodingJob.Dispose();
                encodingJob = null;
            }
        }
        #endregion

    }
}
