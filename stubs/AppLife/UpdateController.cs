// Stand-in for the AppLife update library: the update controller. It checks the update list at
// UpdateLocation, downloads the chosen package, checks its signature and unpacks it over the host.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace Kjs.AppLife.Update.Controller
{
    /// <summary>
    /// UpdateLocation (an http(s) or file URL, or a folder) holds updates.xml:
    /// &lt;updates&gt;&lt;update application="{ApplicationId}" version="1.2.0.0" file="pkg.zip" signature="..."/&gt;&lt;/updates&gt;
    /// file is relative to the location; signature is the base64 RSA PKCS#1 SHA-256 signature of the
    /// package, made with the private half of PublicKeyToken. A package is a zip whose entries are
    /// written over the host assembly's folder. Downloads and the record of the last update are kept
    /// in the local application data folder, Kjs.AppLife.Update/{ApplicationId}; each update applied
    /// adds a line to Kjs.AppLife.Update/Update.log, where NordeDor's log upload looks for updater logs.
    /// </summary>
    public class UpdateController
    {
        readonly Assembly host;

        /// <summary>The host is the assembly that makes the controller; its version is the one updated.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public UpdateController()
        {
            host = Assembly.GetCallingAssembly();
            CustomHttpHeaders = new NameValueCollection();
        }

        /// <summary>Kept only: each update is offered and applied on its own, as with chaining off.</summary>
        public bool EnableAutoChaining { get; set; }
        /// <summary>True uses the system proxy for http(s) requests, false goes direct.</summary>
        public bool AutoDetectProxy { get; set; }
        public NameValueCollection CustomHttpHeaders { get; private set; }
        public string UpdateLocation { get; set; }
        public Guid ApplicationId { get; set; }
        /// <summary>RSA public key (XML) that package signatures are checked with.</summary>
        public string PublicKeyToken { get; set; }
        /// <summary>True: only updates newer than the host assembly's version are listed.</summary>
        public bool UseHostAssemblyVersion { get; set; }
        /// <summary>Kept only: the stand-in never elevates.</summary>
        public UpdateElevationType ElevationType { get; set; }

        /// <summary>Null until CheckForUpdate has read the update list.</summary>
        public ReadOnlyCollection<Update> AllUpdates { get; private set; }
        public Update CurrentUpdate { get; set; }

        static string Root
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Kjs.AppLife.Update"); }
        }

        string Folder
        {
            get { return Path.Combine(Root, ApplicationId.ToString()); }
        }

        string RecordFile
        {
            get { return Path.Combine(Folder, "lastupdate.xml"); }
        }

        /// <summary>Reads the update list; true when it names an update newer than the host.</summary>
        public bool CheckForUpdate()
        {
            Uri list = new Uri(new Uri(UpdateLocation.TrimEnd('/', '\\') + "/"), "updates.xml");
            XDocument doc;
            try
            {
                using (Stream s = Open(list))
                    doc = XDocument.Load(s);
            }
            catch (Exception ex)
            {
                throw new DownloadException("The update list " + list + " could not be read.", ex);
            }
            Version current = UseHostAssemblyVersion ? host.GetName().Version : new Version(0, 0);
            var updates = new List<Update>();
            foreach (XElement e in doc.Root.Elements("update"))
            {
                Version version = Version.Parse((string)e.Attribute("version"));
                if ((Guid?)e.Attribute("application") != ApplicationId || version <= current)
                    continue;
                string file = (string)e.Attribute("file");
                string signature = (string)e.Attribute("signature") ?? "";
                // The download is named by version and signature, so a package published again
                // under the same version is fetched again.
                string id;
                using (SHA256 sha = SHA256.Create())
                    id = BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(signature)), 0, 8).Replace("-", "");
                updates.Add(new Update
                {
                    Version = version,
                    PackageUri = new Uri(list, file),
                    Signature = signature,
                    LocalFile = Path.Combine(Folder, version + "-" + id + "-" + Path.GetFileName(file)),
                });
            }
            AllUpdates = updates.OrderBy(u => u.Version).ToList().AsReadOnly();
            return AllUpdates.Count > 0;
        }

        /// <summary>Fetches the current update's package into the download folder.</summary>
        public void DownloadUpdate()
        {
            Update update = CurrentUpdate;
            Directory.CreateDirectory(Folder);
            string part = update.LocalFile + ".part";
            try
            {
                using (Stream from = Open(update.PackageUri))
                using (Stream to = File.Create(part))
                    from.CopyTo(to);
                File.Delete(update.LocalFile);
                File.Move(part, update.LocalFile);
            }
            catch (Exception ex)
            {
                File.Delete(part);
                throw new DownloadException("The update package " + update.PackageUri + " could not be downloaded.", ex);
            }
        }

        /// <summary>True when the downloaded package carries a valid signature by PublicKeyToken's key.</summary>
        public bool ValidateUpdate()
        {
            byte[] package;
            try
            {
                package = File.ReadAllBytes(CurrentUpdate.LocalFile);
            }
            catch (Exception ex)
            {
                throw new ValidationException("The update package could not be read.", ex);
            }
            try
            {
                using (RSA rsa = RSA.Create())
                {
                    rsa.FromXmlString(PublicKeyToken);
                    return rsa.VerifyData(package, Convert.FromBase64String(CurrentUpdate.Signature), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                }
            }
            catch (Exception)
            {
                // No signature, or one that is not base64: not valid.
                return false;
            }
        }

        /// <summary>
        /// Writes the current package's files over the host's folder and records the result. The host
        /// is neither closed nor restarted and nothing is elevated, the options the caller uses; a
        /// failure is recorded and thrown.
        /// </summary>
        public void ApplyUpdate(ApplyUpdateOptions options)
        {
            try
            {
                string target = Path.GetDirectoryName(host.Location);
                using (ZipArchive zip = new ZipArchive(File.OpenRead(CurrentUpdate.LocalFile)))
                {
                    foreach (ZipArchiveEntry entry in zip.Entries)
                    {
                        string path = Path.Combine(target, entry.FullName);
                        Directory.CreateDirectory(Path.GetDirectoryName(path));
                        if (entry.Name.Length == 0)
                            continue;
                        using (Stream from = entry.Open())
                        using (Stream to = File.Create(path))
                            from.CopyTo(to);
                    }
                }
                Record(UpdateResult.Succeeded, "");
            }
            catch (Exception ex)
            {
                Record(UpdateResult.Failed, ex.Message);
                throw;
            }
        }

        /// <summary>The record the last ApplyUpdate left, or null when no update has been applied.</summary>
        public LastUpdateInformation ReadLastUpdateInformation()
        {
            if (!File.Exists(RecordFile))
                return null;
            XElement e = XElement.Load(RecordFile);
            return new LastUpdateInformation
            {
                Result = (UpdateResult)Enum.Parse(typeof(UpdateResult), (string)e.Attribute("result")),
                ErrorText = e.Value,
                CompletedTime = ((DateTime)e.Attribute("completed")).ToUniversalTime(),
            };
        }

        void Record(UpdateResult result, string errorText)
        {
            Directory.CreateDirectory(Folder);
            File.AppendAllText(Path.Combine(Root, "Update.log"), string.Format("{0:u} {1} {2} {3}{4}",
                DateTime.UtcNow, ApplicationId, CurrentUpdate.Version, result, errorText.Length > 0 ? ": " + errorText : "") + Environment.NewLine);
            new XElement("lastUpdate", new XAttribute("result", result), new XAttribute("completed", DateTime.UtcNow),
                new XAttribute("version", CurrentUpdate.Version), errorText).Save(RecordFile);
        }

        Stream Open(Uri uri)
        {
            WebRequest request = WebRequest.Create(uri);
            HttpWebRequest http = request as HttpWebRequest;
            if (http != null)
            {
                foreach (string name in CustomHttpHeaders)
                    http.Headers[name] = CustomHttpHeaders[name];
                http.AutomaticDecompression = DecompressionMethods.GZip | DecompressionMethods.Deflate;
                if (!AutoDetectProxy)
                    http.Proxy = null;
            }
            return request.GetResponse().GetResponseStream();
        }
    }
}
