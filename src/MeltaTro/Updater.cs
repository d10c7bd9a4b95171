/*
 * Checks a server for a newer build, then downloads, validates and applies it through an
 * UpdaterService. GetUpdate asks the MessageClass client for the published version and compares it
 * with the version of the executing assembly; only a newer version that the service also confirms
 * is selected, downloaded and applied. A package that fails validation sets mForceDownload and
 * starts a 15-second timer whose tick runs GetUpdate again, so the next pass fetches the package
 * anew instead of reusing the copy on disk. The Updating flag keeps a second GetUpdate from
 * starting while one is in progress.
 */
using System;
using System.IO;
using System.Windows.Forms;
using NordeDor.Common;
using System.Reflection;
using NordeDor.Communication;
using System.Security.Cryptography;
using Kjs.AppLife.Update.Controller;

namespace MeltaTro
{
    public class Updater
    {
        public UpdaterService _mUpdateController = null;
        public bool Updating { get; set; }
        public static class Algorithms
        {
            /// <summary>
            /// One shared instance of each hash algorithm, created when Algorithms is first used,
            /// in the form ValidateSignature takes.
            /// </summary>
            public static readonly HashAlgorithm MD5 = new MD5CryptoServiceProvider();
            public static readonly HashAlgorithm SHA1 = new SHA1Managed();
            public static readonly HashAlgorithm SHA256 = new SHA256Managed();
            public static readonly HashAlgorithm SHA384 = new SHA384Managed();
            public static readonly HashAlgorithm SHA512 = new SHA512Managed();
            public static readonly HashAlgorithm RIPEMD160 = new RIPEMD160Managed();
        }

        System.Windows.Forms.Timer mRetryTimer;
        Version currentVersion;
        string customerToken;
        private MessageClass mClass;
        private NordeDorSettings dkSettings;
        private bool mForceDownload;

        /// <summary>
        /// Builds the default service, client and settings from url. The other constructor takes
        /// all three from the caller, and since UpdaterService's members are virtual, a derived
        /// service can be passed in.
        /// </summary>
        public Updater(string url, string customertoken)
            : this(new UpdaterService(url), new MessageClass(NordeDorSettings.Load()), NordeDorSettings.Load(), customertoken) { }

        public Updater(UpdaterService service, MessageClass client, NordeDorSettings settings, string customertoken)
        {
            customerToken = customertoken;
            // The version compared against the server's answer is that of the assembly holding
            // this class.
            currentVersion = Assembly.GetExecutingAssembly().GetName().Version;
            _mUpdateController = service;
            mClass = client;
            dkSettings = settings;
        }

        public UpdaterService UpdateController
        {
            get
            {
                return _mUpdateController;
            }
        }

        public void ApplyUpdate()
        {
            Log.WriteFormatted("Apply Update", "Applying update");
            if (_mUpdateController.ValidateUpdate())
            {
                Log.WriteFormatted("Validate Update", "Valid signature detected");
                try
                {
                    _mUpdateController.ApplyUpdate();
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }

            }
            else
            {
                // The retry ends in GetUpdate, which downloads the package again because
                // mForceDownload is now true.
                Log.WriteError("Invalid Signature, retrying now");
                mForceDownload = true;
                retry();
            }
        }

        public void GetUpdate()
        {
            // Returns at once while a check is running, including a check started by the retry
            // timer.
            if (Updating)
            {
                return;
            }
            var versionResponse=string.Empty;

            try
            {
                Updating = true;
                mClass.GetUpdateVersion(dkSettings.ShortName, customerToken, out versionResponse);
                // Version.Parse throws on an empty or malformed reply; the catch below logs it,
                // and finally clears Updating.
                var updateVersion = Version.Parse(versionResponse);
                Log.WriteFormatted("GetUpdate", "Server responded with version: " + versionResponse + ".  Currently on version: " + currentVersion );
                if (updateVersion > currentVersion)
                {
                    if (_mUpdateController.CheckForUpdate())
                    {
                        DownloadUpdate(updateVersion);
                        ApplyUpdate();
                    }
                }
            }
            catch (System.Exception e)
            {
                Log.WriteException(e);
            }
            finally
            {
                Updating = false;
            }
        }

        public void DownloadUpdate(Version toDownload)
        {
            var versionMatch = false;
            foreach (var update in _mUpdateController.AllUpdates)
            {
                // Version equality compares every component by value, not by reference.
                if (update == toDownload)
                {
                    _mUpdateController.CurrentUpdate = update;
                    versionMatch = true;
                    break;
                }
            }
            if (!versionMatch)
            {
                throw new ArgumentException("Version is unavailable","toDownload");
            }

            // A package already on disk is not fetched again, unless it failed validation.
            if (_mUpdateController.CurrentUpdateIsDownloaded && !mForceDownload)
            {
                return;
            }
            // Cleared before downloading, so each failed validation forces exactly one fresh
            // fetch.
            mForceDownload = false;

            Log.WriteFormatted("DownloadUpdate", "Starting the download");
            _mUpdateController.DownloadUpdate();
            Log.WriteFormatted("DownloadUpdate", "Download completed");
        }

        /// <summary>
        /// Counts a DownloadException as a network error only when it wraps a WebException or
        /// IOException, and a ValidationException whenever it wraps anything. Any other exception
        /// is judged by recursing into its inner exception, and the innermost one counts when it is
        /// a WebException or IOException. Example: an InvalidOperationException wrapping an
        /// IOException yields true.
        /// </summary>
        bool isNetworkError(Exception exception)
        {
            if (exception == null) return false;

            if (exception is DownloadException)
            {
                return (exception.InnerException != null &&
                    (exception.InnerException is System.Net.WebException ||
                     exception.InnerException is System.IO.IOException));
            }

            if (exception is ValidationException)
            {
                return (exception.InnerException != null);
            }

            if (exception.InnerException != null) return isNetworkError(exception.InnerException);
            //Else
            return (exception is System.Net.WebException || exception is System.IO.IOException);
        }

        void retry()
        {
            try
            {
                // The timer and its Tick handler are set up only once, so repeated retries reuse
                // the timer without adding handlers.
                if (mRetryTimer == null)
                {
                    mRetryTimer = new System.Windows.Forms.Timer();
                    mRetryTimer.Tick += mRetryTimer_Tick;
                    mRetryTimer.Interval = 15000;   //Wait 15 secs
                }
                // A Windows Forms timer raises Tick through the message loop of the thread that
                // created it.
                mRetryTimer.Start();
            }
            catch (System.Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        void mRetryTimer_Tick(object sender, EventArgs e)
        {
            (sender as System.Windows.Forms.Timer).Stop();
            this.GetUpdate();
        }

        /// <summary>
        /// Hashes both files with the same algorithm into uppercase hex without dashes and compares
        /// the strings. The outcome and any I/O error go only to the log.
        /// </summary>
        public void ValidateSignature(string ServerfileName, string ClientfileName, HashAlgorithm algorithm)
        {
            string serverSignature = "";
            string clientSignature = "";

            try
            {
                using (var server = new BufferedStream(File.OpenRead(ServerfileName), 100000))
                {
                    serverSignature = BitConverter.ToString(algorithm.ComputeHash(server)).Replace("-", string.Empty);
                }
                using (var client = new BufferedStream(File.OpenRead(ClientfileName), 100000))
                {
                    clientSignature = BitConverter.ToString(algorithm.ComputeHash(client)).Replace("-", string.Empty);
                }
                if (serverSignature == clientSignature)
                {
                    Log.WriteFormatted("Validate Signature", "Signature Verified");
                }
                else
                    Log.WriteFormatted("Validate Signature", "Signature is Invalid");
            }
            catch (System.Exception e)
            {
                Log.WriteException(e);
            }
        }
    }
}
