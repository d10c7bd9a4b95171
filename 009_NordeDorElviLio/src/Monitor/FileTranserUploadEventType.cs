using System;

namespace NordeDor.ElviLio.Monitor
{
    /// <summary>
    /// Serializable, so renaming or reordering members changes how stored values map back.
    /// </summary>
    [Serializable]
    public enum FileTranserUploadEventType
    {
        NONE,
        FILEGROUP_UPLOAD_STARTED,
        FILEGROUP_UPLOAD_COMPLETED,
        FILEGROUP_UPLOAD_CANCELLED,
       
        FILE_UPLOAD_STARTED,
        FILE_CHUNK_UPLOADED,
        FILE_UPLOAD_COMPLETED,
        FILE_UPLOAD_ERROR
    }
}
