using System;

namespace NordeDor.Common
{
    /// <summary>
    /// The communication string: all connection values in one line a user can paste, in the form
    /// nordedor://Server[:Port]/InstitutionName?ssl=true|false.
    /// </summary>
    public class NordeDorCommunicationsParser
    {
        const string Scheme = "nordedor";

        public NordeDorCommunicationsParser()
        {
            Server = string.Empty;
            InstitutionName = string.Empty;
            Port = string.Empty;
        }

        public string Server { get; set; }
        public string InstitutionName { get; set; }
        public bool SSL { get; set; }
        /// <summary>
        /// The port as typed; empty means the default port for SSL or not.
        /// </summary>
        public string Port { get; set; }

        /// <summary>
        /// Builds the string from the values; false (and value untouched) when Server is empty or
        /// Port is not a port number.
        /// </summary>
        public bool CreateCommunicationString(ref string value)
        {
            int port = 0;
            if (string.IsNullOrEmpty(Server) || Server.Trim() != Server || Server.IndexOfAny(new[] { '/', ':', '?', '@', ' ' }) >= 0)
                return false;
            if (!string.IsNullOrEmpty(Port) && (!int.TryParse(Port, out port) || port < 1 || port > 65535))
                return false;
            value = Scheme + "://" + Server + (port > 0 ? ":" + port.ToString() : "") + "/" + Uri.EscapeDataString(InstitutionName ?? "") + "?ssl=" + (SSL ? "true" : "false");
            return true;
        }

        public bool ValidateCommunicationString(string commString)
        {
            Uri uri;
            return TryRead(commString, out uri);
        }

        /// <summary>
        /// Sets the values from a communication string; throws FormatException when it is not one.
        /// </summary>
        public void ParseCommunicationString(string commString)
        {
            Uri uri;
            if (!TryRead(commString, out uri))
                throw new FormatException("Not a NordeDor communication string: " + commString);
            Server = uri.Host;
            Port = uri.IsDefaultPort ? string.Empty : uri.Port.ToString();
            InstitutionName = Uri.UnescapeDataString(uri.AbsolutePath.TrimStart('/'));
            SSL = uri.Query.Equals("?ssl=true", StringComparison.OrdinalIgnoreCase);
        }

        static bool TryRead(string commString, out Uri uri)
        {
            return Uri.TryCreate((commString ?? "").Trim(), UriKind.Absolute, out uri)
                && uri.Scheme == Scheme && uri.Host.Length > 0
                && (uri.Query == "" || uri.Query.StartsWith("?ssl=", StringComparison.OrdinalIgnoreCase));
        }
    }
}
