namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Security.Cryptography;
    using System.Xml.Serialization;
    using NordeDor.Common;

    /// <summary>
    /// One file of a transfer between instructor and workstation. Location tells the receiver
    /// where the file goes; ChunkData holds the chunk being moved.
    /// </summary>
    [Serializable]
    public class MonitorEventFile
    {
        [XmlAttribute] public Guid FileID = Guid.NewGuid();
        [XmlAttribute] public Guid GroupID;
        [XmlAttribute] public string FileName = string.Empty;
        [XmlAttribute] public string FilePath = string.Empty;
        [XmlAttribute] public string Location = string.Empty;
        [XmlAttribute] public int Length;
        [XmlAttribute] public int Instruction;
        [XmlAttribute] public string FileHash = string.Empty;
        [XmlAttribute] public bool Duplicate;
        [XmlAttribute] public string DUserID = string.Empty;
        [XmlAttribute] public Guid WksID;
        [XmlIgnore] public bool LastChunk;
        [XmlIgnore] public byte[] ChunkData;

        public MonitorEventFile()
        {
        }

        public MonitorEventFile(string fileName, string filePath, string location, int length)
        {
            FileName = fileName;
            FilePath = filePath;
            Location = location;
            Length = length;
        }

        /// <summary>
        /// The system icon of the file, for the transfer lists.
        /// </summary>
        [XmlIgnore]
        public System.Drawing.Icon FileIcon
        {
            get { return System.Drawing.Icon.ExtractAssociatedIcon(FilePath); }
        }

        /// <summary>
        /// Base64 MD5 of the file's content, sent with the file so the receiver can spot a copy it
        /// already has.
        /// </summary>
        public void GenerateFileHash()
        {
            using (FileStream fs = new FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (MD5 md5 = MD5.Create())
            {
                FileHash = Convert.ToBase64String(md5.ComputeHash(fs));
            }
        }

        /// <summary>
        /// A copy with a new FileID, for sending the same file again.
        /// </summary>
        public MonitorEventFile Copy()
        {
            MonitorEventFile copy = (MonitorEventFile)MemberwiseClone();
            copy.FileID = Guid.NewGuid();
            return copy;
        }

        /// <summary>
        /// The size as shown in the transfer lists.
        /// </summary>
        public override string ToString()
        {
            if (Length >= 1024 * 1024)
                return string.Format("{0:0.#}MB", Length / (1024d * 1024d));
            return string.Format("{0}KB", Math.Max(1, Length / 1024));
        }
    }

    /// <summary>
    /// The files sent or submitted together. GroupID is new for every group; RequestID ties a
    /// workstation's submission to the instructor's file request.
    /// </summary>
    [Serializable]
    public class MonitorEventFileGroup
    {
        [XmlAttribute] public Guid GroupID = Guid.NewGuid();
        [XmlAttribute] public Guid RequestID;
        [XmlAttribute] public Guid WhoID;
        [XmlAttribute] public string DUserID = string.Empty;
        [XmlAttribute] public bool UserCanceledRequest;
        [XmlElement(ElementName = "FILE")]
        public List<MonitorEventFile> Files = new List<MonitorEventFile>();

        /// <summary>
        /// Adds the file to this group, which then owns it.
        /// </summary>
        public void Add(MonitorEventFile file)
        {
            file.GroupID = GroupID;
            Files.Add(file);
        }

        [XmlIgnore]
        public int Count
        {
            get { return Files.Count; }
        }

        /// <summary>
        /// Sum of the file lengths in bytes.
        /// </summary>
        [XmlIgnore]
        public int TotalLength
        {
            get
            {
                int total = 0;
                foreach (MonitorEventFile file in Files)
                    total += file.Length;
                return total;
            }
        }
    }

    /// <summary>
    /// The instructor's request for files from the workstations.
    /// </summary>
    [Serializable]
    [XmlRoot(ElementName = "FILEREQ")]
    public class MonitorFileTransfer
    {
        [XmlAttribute] public Guid UniqueID;
        [XmlAttribute] public string Instructor = string.Empty;
        [XmlAttribute] public string ClassName = string.Empty;
        [XmlAttribute] public string InstructorMessage = string.Empty;
        [XmlAttribute] public int MaxTotalFileSizeLimit;
        [XmlAttribute] public bool FileRequestHandled;

        /// <summary>
        /// An empty request (UniqueID empty) withdraws the current one.
        /// </summary>
        public MonitorFileTransfer()
        {
        }

        public MonitorFileTransfer(string instructor, string className, string message, int maxTotalFileSizeLimit)
        {
            UniqueID = Guid.NewGuid();
            Instructor = instructor;
            ClassName = className;
            InstructorMessage = message;
            MaxTotalFileSizeLimit = maxTotalFileSizeLimit;
        }

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(MonitorFileTransfer));

        public static string XmlSerialize(MonitorFileTransfer request)
        {
            return MonitorXml.Serialize(Serializer, request);
        }

        public static MonitorFileTransfer XmlDeserialize(string xml)
        {
            return (MonitorFileTransfer)MonitorXml.Deserialize(Serializer, xml);
        }
    }

    /// <summary>
    /// Progress notice of a file upload (MonitorEventType.FILE_TRANSFER_UPLOAD); data is a
    /// FileTransferUploadFileGroup or a FileTransferUploadFile.
    /// </summary>
    [Serializable]
    public class FileTransferUploadData
    {
        public FileTranserUploadEventType EventType;
        public object data;
    }

    [Serializable]
    public class FileTransferUploadFileGroup
    {
        public Guid gFileGroupID;
        public int nFilesCount;
        public int nFilesUploaded;
        /// <summary>
        /// In KB, as MCRSendFileGroup counts.
        /// </summary>
        public int nTotalFilesBytes;
        public int nTotalFilesBytesUploaded;
    }

    [Serializable]
    public class FileTransferUploadFile : FileTransferUploadFileGroup
    {
        public Guid gFILEID;
        public string sFileName;
        public int nFileBytes;
        public int nFileChunkCount;
        public int nFileChunksUploaded;
    }

    /// <summary>
    /// Progress notice of a file download (MonitorEventType.FILE_TRANSFER_DOWNLOAD); data is a
    /// FileTransferDownloadFileGroup or a FileTransferDownloadFile.
    /// </summary>
    [Serializable]
    public class FileTransferDownloadData
    {
        public FileTranserDownloadEventType EventType;
        public object data;
    }

    /// <summary>
    /// What every download notice tells: the file group and the workstation it comes from.
    /// </summary>
    [Serializable]
    public abstract class FileTransferDownloadEventAbstract
    {
        public Guid gFileGroupID;
        public Guid gWksID;
        public int nFilesCount;
    }

    [Serializable]
    public class FileTransferDownloadFileGroup : FileTransferDownloadEventAbstract
    {
    }

    [Serializable]
    public class FileTransferDownloadFile : FileTransferDownloadEventAbstract
    {
        public string sDUserID;
        public Guid gFILEID;
        public string sFileName;
        public int nFileBytes;
        public int nFileChunkCount;
        public int nFileChunksDownloaded;
    }
}
