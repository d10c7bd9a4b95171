using NordeDor.Common;
using NordeDor.Monitor;

namespace NordeDor.Host.Interface
{
    /// <summary>
    /// The service has no user to show an error to: what is reported goes to its log.
    /// </summary>
    public class ErrorReporter : IErrorReporter
    {
        private readonly LogService log;

        public ErrorReporter(LogService log)
        {
            this.log = log;
        }

        public void Report(string errorText)
        {
            log.WriteFormatted("ErrorReporter", errorText);
        }
    }
}
