using System;
using NordeDor.Common;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Signature of DesktopDetector.DesktopChanged; the detector always passes null args.
    /// </summary>
    public delegate void DesktopChangedHandler(object sender, EventArgs args);
}
