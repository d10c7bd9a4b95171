using System;

namespace NordeDor.ElviLio.Monitor
{
    /// <summary>
    /// Serializable, so renaming or reordering members changes how stored values map back.
    /// </summary>
    [Serializable]
    public enum FileTranserDownloadEventType
    {
        NONE,
        FILEGROUP_DOWNLOAD_STARTED,
        FILEGROUP_DOWNLOAD_COMPLETED,
        FILEGROUP_DOWNLOAD_CANCELLED,

        FILE_DOWNLOAD_STARTED,
        FILE_CHUNK_DOWNLOAD,
        FILE_DOWNLOAD_COMPLETED
    }
}
