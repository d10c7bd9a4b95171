/*
 * Numbers the events of an upload: a file group starting, completing or being cancelled, and each
 * file starting, sending a chunk, completing, failing or being cancelled. NONE is zero. The
 * EVENTTYPE names are aliases with the same values, so one switch cannot use both names of a value
 * as case labels.
 */
using System;

namespace NordeDor.ElviLio.Monitor
{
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
        FILE_UPLOAD_ERROR,
        FILE_UPLOAD_CANCELLED,
        // The names the workstation's submission window reads.
        EVENTTYPE_FILE_GROUP_QUEUED = FILEGROUP_UPLOAD_STARTED,
        EVENTTYPE_FILE_GROUP_COMPLETE = FILEGROUP_UPLOAD_COMPLETED,
        EVENTTYPE_FILE_GROUP_CANCELLED = FILEGROUP_UPLOAD_CANCELLED,
        EVENTTYPE_FILE_SUBMIT_START = FILE_UPLOAD_STARTED,
        EVENTTYPE_FILE_SUBMIT_COMPLETE = FILE_UPLOAD_COMPLETED,
        EVENTTYPE_FILE_NOT_UPLOADED = FILE_UPLOAD_ERROR,
        EVENTTYPE_FILE_SUBMIT_CANCELLED = FILE_UPLOAD_CANCELLED
    }
}
