namespace NordeDor.Common
{
    /// <summary>
    /// A <see cref="System.Exception"/> for errors that occur while attempting to show
    /// a print preview modal dialog.
    /// </summary>
    public class PrintPreviewModalException : System.Exception
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public PrintPreviewModalException() : base() {}

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="message"></param>
        public PrintPreviewModalException(string message) : base(message) {}
    }
}
