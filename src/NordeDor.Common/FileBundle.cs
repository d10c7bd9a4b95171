using System;
using System.Collections.Generic;

namespace NordeDor.Common
{
    /// <summary>
    /// One piece of a file a workstation handed in: nChunks chunks starting at nChunk, nBundleLen
    /// bytes in all. MCRGetFileBundle fills ChunkData and nRetCode from the server's reply.
    /// </summary>
    public class FileChunks
    {
        public string sDuserID;
        public string sFileName;
        public string sFilePath;
        public string sFileLocation;
        public int nFileLen;
        public Guid gWksID;
        public Guid gFileID;
        public Guid gGroupID;
        public int nChunk;
        public int nChunks;
        public long nBundleLen;
        /// <summary>True when this piece ends the file.</summary>
        public bool bLastChunks;
        public int nRetCode;
        public byte[] ChunkData;
    }

    /// <summary>
    /// File pieces fetched from the server in one request (the files students handed in), with the
    /// file groups (MonitorEventFileGroup) they complete.
    /// </summary>
    public class FileBundle : IDisposable
    {
        public FileBundle()
        {
            RequestedChunks = new List<FileChunks>();
            FileGroupObjects = new List<object>();
        }

        public Guid gMCRID;
        public int nInstID;

        public List<FileChunks> RequestedChunks { get; private set; }

        /// <summary>
        /// The MonitorEventFileGroup objects whose files this bundle fetches.
        /// </summary>
        public List<object> FileGroupObjects { get; private set; }

        /// <summary>
        /// Bytes requested so far (the sum of nBundleLen).
        /// </summary>
        public long nCurrentSize { get; private set; }

        public void AddFileChunk(string sDuserID, string sFileName, string sFilePath, string sFileLocation, int nFileLen,
            Guid gWksID, Guid gFileID, Guid gGroupID, int nChunk, int nChunks, long nBundleLen, bool bLastChunks)
        {
            RequestedChunks.Add(new FileChunks
            {
                sDuserID = sDuserID,
                sFileName = sFileName,
                sFilePath = sFilePath,
                sFileLocation = sFileLocation,
                nFileLen = nFileLen,
                gWksID = gWksID,
                gFileID = gFileID,
                gGroupID = gGroupID,
                nChunk = nChunk,
                nChunks = nChunks,
                nBundleLen = nBundleLen,
                bLastChunks = bLastChunks
            });
            nCurrentSize += nBundleLen;
        }

        /// <summary>
        /// The requested piece of that file, or null when none was requested.
        /// </summary>
        public FileChunks GetFileChunks(Guid gFileID)
        {
            return RequestedChunks.Find(fc => fc.gFileID == gFileID);
        }

        /// <summary>
        /// Drops the fetched data and the lists.
        /// </summary>
        public void Dispose()
        {
            foreach (FileChunks fc in RequestedChunks)
                fc.ChunkData = null;
            RequestedChunks.Clear();
            FileGroupObjects.Clear();
            nCurrentSize = 0;
        }
    }
}
