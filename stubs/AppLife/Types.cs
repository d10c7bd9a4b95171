// Stand-in for the AppLife update library: the options, results, update entries and errors MeltaTro uses.
using System;

namespace Kjs.AppLife.Update.Controller
{
    [Flags]
    public enum ApplyUpdateOptions
    {
        None = 0,
        DontExitOnUpdate = 1,
        ElevateIfNeeded = 2,
        DontRestart = 4,
    }

    public enum UpdateElevationType { Never }

    public enum UpdateResult { Succeeded, Failed }

    /// <summary>One update the update location lists: its version and where its package is.</summary>
    public class Update
    {
        internal Uri PackageUri;
        internal string Signature;
        internal string LocalFile;

        public Version Version { get; internal set; }

        /// <summary>True once the package is in the local download folder.</summary>
        public bool IsDownloaded
        {
            get { return System.IO.File.Exists(LocalFile); }
        }
    }

    /// <summary>The record the last ApplyUpdate left: how it ended, when, and why it failed.</summary>
    public class LastUpdateInformation
    {
        public UpdateResult? Result { get; internal set; }
        public string ErrorText { get; internal set; }
        public DateTime CompletedTime { get; internal set; }
    }

    /// <summary>The update list or a package could not be fetched; the cause is the inner exception.</summary>
    public class DownloadException : Exception
    {
        public DownloadException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>A downloaded package could not be checked; the cause is the inner exception.</summary>
    public class ValidationException : Exception
    {
        public ValidationException(string message, Exception inner) : base(message, inner) { }
    }
}
