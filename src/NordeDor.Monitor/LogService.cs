using System;
using NordeDor.Common;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The log as an object, for classes that are handed their logger.
    /// </summary>
    public class LogService
    {
        public bool WriteFormatted(string title, string info)
        {
            return Log.WriteFormatted(title, info);
        }

        public bool WriteException(Exception ex)
        {
            return Log.WriteException(ex);
        }

        public bool WriteError(int error, string info)
        {
            return Log.WriteError(error, info);
        }
    }
}
