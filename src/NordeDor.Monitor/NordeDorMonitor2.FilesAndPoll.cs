using System;
using System.IO;
using System.Threading;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The files the teacher sends (frmFileTransfer, MCRSendFileGroup) and the teacher's monitor
    /// poll (frmPollingMonitor, SetPoll), on the student's side.
    /// </summary>
    public partial class NordeDorMonitor2
    {
        /// <summary>
        /// Where a sent file is fetched to, named by its FileID, before dkInteraction puts it where
        /// the teacher chose: the temporary folder the file request hands files through.
        /// </summary>
        private static readonly string DownloadFolder =
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\NordeDor\data\tmp";

        /// <summary>
        /// A file group the teacher sent: fetched on a thread of its own (MCRGetFileGroup raises
        /// each chunk for WriteFileChunk, then tells the teacher), then handed to dkInteraction,
        /// which puts the files in place and tells the student.
        /// </summary>
        private void ReceiveFiles(MonitorEventFileGroup filegroup)
        {
            Thread download = new Thread(() =>
            {
                try
                {
                    Directory.CreateDirectory(DownloadFolder);
                    int nRetCode = mcr.MCRGetFileGroup(filegroup);
                    LogResult(Errors.ERR_MCR_FILETRANSFER_GET_FILE_EX, nRetCode);
                    if (nRetCode == 0)
                        interaction.ReceiveFiles(filegroup, DownloadFolder);
                    foreach (MonitorEventFile file in filegroup.Files)
                        File.Delete(Path.Combine(DownloadFolder, file.FileID.ToString()));
                }
                catch (Exception e)
                {
                    Log.WriteException(e, Errors.ERR_MCR_FILETRANSFER_GET_FILE_EX);
                }
            });
            download.IsBackground = true;
            download.Start();
        }

        /// <summary>
        /// A chunk of a file being fetched, appended to its download.
        /// </summary>
        private static void WriteFileChunk(MonitorEventFile file)
        {
            using (FileStream fs = new FileStream(Path.Combine(DownloadFolder, file.FileID.ToString()), FileMode.Append, FileAccess.Write))
                fs.Write(file.ChunkData, 0, file.ChunkData.Length);
        }

        /// <summary>
        /// A new poll in the state goes up on the student's screen (not when the state already
        /// holds this workstation's answer) and a withdrawn one comes down; the chosen answer goes
        /// to the teacher's tally.
        /// </summary>
        private void ApplyPoll(MonitorEventWksState state)
        {
            MonitorPoll poll = state.oMonitorPoll ?? new MonitorPoll();
            if (poll.UniqueID == (applied.oMonitorPoll == null ? Guid.Empty : applied.oMonitorPoll.UniqueID))
                return;
            if (!string.IsNullOrEmpty(state.strMCFinalAnswer))
                poll = new MonitorPoll();
            Thread asking = new Thread(() =>
            {
                try
                {
                    string answer = interaction.GetPollAnswer(poll);
                    if (!string.IsNullOrEmpty(answer))
                        mcr.MCRSetPollAnswer(answer);
                }
                catch (Exception e)
                {
                    Log.WriteException(e, Errors.ERR_MCR_SERVER_SETPOLLANSWER_EX);
                }
            });
            asking.IsBackground = true;
            asking.Start();
        }
    }
}
