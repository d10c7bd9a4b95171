using System;
using System.IO;
using System.Xml.Serialization;
using NordeDor.Common;

namespace NordeDor.ElviLio.Client
{
    /// <summary>
    /// A link file (.dlnk) to a notebook on a NordeDor server: the server's connection string,
    /// the class, the notebook's name and owner and whether it is shared, as one XML element.
    /// </summary>
    [XmlRoot(ElementName = "DLNK")]
    public class ServerNotebookLink
    {
        [XmlAttribute(AttributeName = "CON")]
        public string ConnectionString;
        [XmlAttribute(AttributeName = "CID")]
        public string ClassID;
        [XmlAttribute(AttributeName = "CNM")]
        public string ClassName;
        [XmlAttribute(AttributeName = "NBN")]
        public string NotebookName;
        [XmlAttribute(AttributeName = "OWN")]
        public string NotebookOwner;
        [XmlAttribute(AttributeName = "SHR")]
        public bool IsShared;

        /// <summary>
        /// Writes a link file for the notebook; false when it can't be written.
        /// </summary>
        public bool CreateLink(string path, string connStr, string classGuid, string className, string noteName, string noteOwner, bool isShared)
        {
            try
            {
                ServerNotebookLink link = new ServerNotebookLink
                {
                    ConnectionString = connStr, ClassID = classGuid, ClassName = className,
                    NotebookName = noteName, NotebookOwner = noteOwner, IsShared = isShared
                };
                using (FileStream fs = File.Create(path))
                {
                    new XmlSerializer(typeof(ServerNotebookLink)).Serialize(fs, link);
                }
                return true;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Reads the link file; false when it can't be read or names no class or notebook.
        /// </summary>
        public bool GetInfoFromLink(string path, out string connStr, out string classGuid, out string className, out string noteName, out string noteOwner, out bool isShared)
        {
            connStr = classGuid = className = noteName = noteOwner = null;
            isShared = false;
            try
            {
                ServerNotebookLink link;
                using (FileStream fs = File.OpenRead(path))
                {
                    link = (ServerNotebookLink)new XmlSerializer(typeof(ServerNotebookLink)).Deserialize(fs);
                }
                if (string.IsNullOrEmpty(link.ClassID) || string.IsNullOrEmpty(link.NotebookName))
                    return false;
                connStr = link.ConnectionString;
                classGuid = link.ClassID;
                className = link.ClassName;
                noteName = link.NotebookName;
                noteOwner = link.NotebookOwner;
                isShared = link.IsShared;
                return true;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }
    }
}
