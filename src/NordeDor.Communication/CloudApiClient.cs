/*
 * Queries the cloud application catalog over HTTP GET for apps matching a search term, server and
 * short name, and returns the raw response body as text. A token-based Authorization header is
 * sent with each request, and an empty string is returned when the status is not 200.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
namespace NordeDor.Communication
{
    public class CloudApiClient
    {
        /// <summary>
        /// Read from loaded settings once per instance and used as a prefix with no separator
        /// added, so it needs its trailing slash before "apps".
        /// </summary>
        private string ApiServer = NordeDor.Common.NordeDorSettings.Load().AppCatalogUrl;
        private string authKey = "YOUR_AUTH_KEY";
        public virtual string GetApplicationsFromCloud(String searchTerm, String server, String shortname)
        {
            String response = String.Empty;
            // Only the search term is escaped, and a null term becomes an empty term= value;
            // server and shortname are inserted as given.
            var serviceUrl = string.Format("{0}apps?server={1}&inst={2}&term={3}", ApiServer, server, shortname, Uri.EscapeDataString(searchTerm ?? String.Empty));
            WebRequest request = WebRequest.Create(serviceUrl);
            request.ContentType = @"text/plain";
            request.Method = @"GET";
            var authInfo = string.Format(@"{0}:{1}", "token", authKey);
            // The header value is the Base64 of "token:" plus the key, with no scheme prefix in
            // front.
            var authorizationHeader = string.Format(@"{0}", Convert.ToBase64String(Encoding.ASCII.GetBytes(authInfo)));
            request.Headers[HttpRequestHeader.Authorization] = authorizationHeader;
            // 30000 milliseconds, which is 30 seconds.
            request.Timeout = 30000;
            // GetResponse throws a WebException on error statuses and timeouts, so those reach the
            // caller instead of returning an empty string.
            using (WebResponse webResponse = request.GetResponse())
            {
                HttpWebResponse httpWebResponse = (HttpWebResponse)webResponse;
                if (httpWebResponse.StatusCode == HttpStatusCode.OK)
                {
                    Stream receiveStream = webResponse.GetResponseStream();
                    StreamReader readStream = new StreamReader(receiveStream);
                    response = readStream.ReadToEnd();
                    readStream.Close();
                    webResponse.Close();
                }
            }
            return response;
        }
    }
}
