/*
 * Numbers the events of a download: a file group starting, completing or being cancelled, and each
 * file starting, receiving a chunk and completing. The later names are aliases that share those
 * values.
 */
using System;

namespace NordeDor.ElviLio.Monitor
{
    [Serializable]
    public enum FileTranserDownloadEventType
    {
        NONE,
        FILEGROUP_DOWNLOAD_STARTED,
        FILEGROUP_DOWNLOAD_COMPLETED,
        FILEGROUP_DOWNLOAD_CANCELLED,

        FILE_DOWNLOAD_STARTED,
        FILE_CHUNK_DOWNLOAD,
        FILE_DOWNLOAD_COMPLETED,
        // The names the instructor's file receive window reads.
        DownloadStarted = FILEGROUP_DOWNLOAD_STARTED,
        DownloadCompleted_Partial = FILEGROUP_DOWNLOAD_COMPLETED,
        DownloadCancelled = FILEGROUP_DOWNLOAD_CANCELLED,
        FileCreate = FILE_DOWNLOAD_STARTED,
        FileChunk = FILE_CHUNK_DOWNLOAD,
        FileClose = FILE_DOWNLOAD_COMPLETED
    }
}
