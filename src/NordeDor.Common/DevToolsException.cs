namespace NordeDor.Common
{
    using System;

    /// <summary>
    /// Dev problem exception.
    /// </summary>
    public class DevToolsException : Exception
    {
        /// <summary>
        /// Initializes a new instance of the DevToolsException class.
        /// </summary>
        public DevToolsException()
        {
        }

        /// <summary>
        /// Initializes a new instance of the DevToolsException class.
        /// </summary>
        /// <param name="message">An error message.</param>
        public DevToolsException(string message)
            : base(message)
        {
        }
    }
}
