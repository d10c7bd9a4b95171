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
        Error
    }
    /// <summary>
    /// Carries audio event data.
    /// </summary>
    public delegate void NordeDorAudioEvent(AudioEventData o);
}
