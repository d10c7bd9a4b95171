namespace NordeDor.ElviLio.Controls
{
    using System;
    using System.Windows.Forms;
    using Microsoft.Win32.SafeHandles;
    using NordeDor.ElviLio.Media;

    using NordeDor.Common;
    /// <summary>
    /// Audio events: nugget and file transfers, plus exception and error.
    /// </summary>
    public enum AudioEventCode
    {
        None,
        NuggetUploaded,
        NuggetDownloaded,
        FileUploaded,
        FileDownloaded,
        Exception,
        Error,
        // The transfer windows' names: chunk progress ("count:ms" up, "total:count:ms" down),
        // completion (elapsed ms), a failure code, and an exception ("code:text").
        UploadFileProgress = NuggetUploaded, UPLOAD_AUDIO_FILE_PROGRESS = NuggetUploaded,
        DownloadFileProgress = NuggetDownloaded, GET_AUDIO_FILE_PROGRESS = NuggetDownloaded,
        UploadFileComplete = FileUploaded, UPLOAD_AUDIO_FILE_COMPLETE = FileUploaded,
        DownloadFileComplete = FileDownloaded, GET_AUDIO_FILE_COMPLETE = FileDownloaded,
        FileTransferError = Error, FAILED = Error, SaveError = Exception, WARNING = Exception
    }
    /// <summary>
    /// Carries audio event data.
    /// </summary>
    public delegate void NordeDorAudioEvent(AudioEventData o);
}
