namespace NordeDor.Common
{
    /// <summary>
    /// A <see cref="System.Exception"/> for errors that occur while attempting to show
    /// a modal dialog.
    /// </summary>
    public class ModalDialogException : System.Exception
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public ModalDialogException() : base() {}

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="message">The exception message</param>
        public ModalDialogException(string message) : base(message) {}
    }
}
