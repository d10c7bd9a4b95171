/*
 * Shows a dialog in which a participant builds an outbox of files, within a total byte limit and a
 * cap on the number of files, and submits them as a MonitorEventFileGroup. ShowMe and ReshowMe run
 * on a worker thread. They post the form's creation or reset to the UI thread through
 * frmMonitorInteraction.Instance.label1.BeginInvoke, then block on an AutoResetEvent until the
 * form raises RaiseFilesSubmittedEvent. After that they read DialogResult, FileGroup and
 * bUSERCANCELED. The static instance field tracks the open form, and a request with a different ID
 * closes it first. During upload, UpdateFileTransferUploadStatus turns transfer events into
 * progress-bar, row-status and Prepare* state changes. FormClosing refuses every close unless
 * bFORCEDCLOSE is set, and only CancelAndCloseForm sets it to true.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Linq;
using System.Threading;

using NordeDor.ElviLio.Monitor;
using NordeDor.Common;
using NordeDor.ModernUITools;
using NordeDor.Monitor.ModernUI.exe;

namespace NordeDor.Monitor
{
    public partial class frmFileTransferParticipant : Form
    {
        /// <summary>
        /// Source tag passed to the Log.WriteFormatted calls in this class.
        /// </summary>
        private static string MYCLASSNAME = "frmFileTransferParticipant";

        /// <summary>
        /// Set to true by PrepareForCancellation and cleared by PrepareForSubmission and
        /// PrepareForReset, so it reads true only after the current submission has been cancelled
        /// or the form force-closed.
        /// </summary>
        public bool bCANCELTRANSFER = false;
        /// <summary>
        /// Gate checked in frmFileTransferParticipant_FormClosing: while false, every close attempt
        /// is cancelled. CancelAndCloseForm is the only code that sets it to true; the constructor,
        /// ReshowMe and PrepareForReset set it back to false.
        /// </summary>
        public bool bFORCEDCLOSE = false;
        /// <summary>
        /// Records that the user confirmed a cancel or close; ShowMe and ReshowMe copy it into the
        /// returned group's UserCanceledRequest.
        /// </summary>
        public bool bUSERCANCELED = false;

        private string m_Message = string.Empty;
        private string m_Instructor = string.Empty;
        private string m_ClassName = string.Empty;
        private Guid m_UniqueID = Guid.Empty;
        /// <summary>
        /// Local folder under CommonApplicationData that ProcessOutboxItems copies network-hosted
        /// files into before submission.
        /// </summary>
        private string m_TempDirectory = string.Empty;

        /// <summary>
        /// Cap on outbox entries, enforced both in AddFiles before any dialog opens and again per
        /// file in ProcessFilesToAdd.
        /// </summary>
        private int m_MaxTotalFiles = 10;
        /// <summary>
        /// Limit in bytes: AddFiles divides it by 1048576 for megabytes and the constructor's log
        /// divides it by 1024 for kilobytes. While it stays 0, AddFiles reports the outbox as full
        /// at once because 0 &gt;= 0.
        /// </summary>
        private int m_MaxTotalFileSizeLimit = 0;
        /// <summary>
        /// Counts confirmed cancellations made during a transfer in btnCancel_Click. Below 2 a
        /// confirmation only cancels the upload; at 2 a further confirmation closes the form.
        /// </summary>
        private int m_CancellationCount = 0;
        /// <summary>
        /// True from PrepareForSubmission until cancellation, completion or reset.
        /// UpdateFileTransferUploadStatus ignores events while it is false, and it keeps the Remove
        /// button disabled.
        /// </summary>
        private bool m_isFileTransferInProgress = false;

        /// <summary>
        /// Holds the last form constructed, cleared again in FormClosed. ShowMe and ReshowMe use it
        /// to decide whether to reuse, replace or close a form.
        /// </summary>
        public static frmFileTransferParticipant instance = null;
        /// <summary>
        /// Shared by all instances. Starts at the user's Personal folder and is moved to the folder
        /// of each file picked in the Open File dialog, so the next dialog opens where the user
        /// last looked.
        /// </summary>
        public static string InitialFileDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
        
        public delegate void FileSubmitted();
        /// <summary>
        /// Backing delegate for RaiseFilesSubmittedEvent; the form invokes it directly in
        /// btnSubmit_Click and FormClosing.
        /// </summary>
        private FileSubmitted ct;
        /// <summary>
        /// Raised at most once per submission cycle, guarded by m_HasRaisedFilesSubmittedEvent.
        /// ShowMe attaches a handler that sets the wait handle, so raising it is what unblocks the
        /// waiting caller thread.
        /// </summary>
        public event FileSubmitted RaiseFilesSubmittedEvent
        {
            add
            {
                ct += value;
            }

            remove
            {
                ct -= value;
            }
        }
        /// <summary>
        /// Set when the event fires, either from a successful submit or from a forced close, so a
        /// later close after a submit does not signal the wait handle again. PrepareForReset clears
        /// it so ReshowMe can wait on a fresh cycle.
        /// </summary>
        private bool m_HasRaisedFilesSubmittedEvent = false;

        /// <summary>
        /// Files accepted for submission. ProcessOutboxItems fills it from the list rows and sets
        /// it to null if any row fails. PrepareForCancellation swaps in an empty group and
        /// PrepareForReset sets it to null. ShowMe compares its GroupID with the request ID when it
        /// is not null.
        /// </summary>
        private MonitorEventFileGroup FileGroup = null;
        /// <summary>
        /// Full paths of the files currently listed, used for duplicate and count checks.
        /// btnRemove_Click keeps it in step with the list by removing each row's ToolTipText, which
        /// holds the same full path.
        /// </summary>
        private List<string> m_OutboxFiles = null;
        /// <summary>
        /// Signalled by the handler ShowMe attaches to RaiseFilesSubmittedEvent; ReshowMe replaces
        /// it with its own handle before showing the form again.
        /// </summary>
        public AutoResetEvent autoResetEvent = null;

        /// <summary>
        /// Builds the controls, registers the form as the static instance and ensures the temp
        /// folder exists. It does not create FileGroup or m_OutboxFiles; the overload taking a
        /// MonitorFileTransfer chains here first and then creates both.
        /// </summary>
        public frmFileTransferParticipant()
        {
            // Build form
            InitializeComponent();
            // Set after InitializeComponent so this resource string replaces the title applied
            // from the form's resources.
            this.Text = Properties.Resources.MonitorFileRequest; 

            // Assign self
            instance              = this;
            bFORCEDCLOSE          = false;
            bUSERCANCELED         = false;
            bCANCELTRANSFER       = false;

            // Calculate temporary folder's path
            m_TempDirectory  = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
            // Appended to CommonApplicationData, giving the folder that ProcessOutboxItems later
            // uses as the target of File.Copy.
            m_TempDirectory += @"\NordeDor\data\tmp";

            // Create temporary directory, if it does not exist.
            if (!Directory.Exists(m_TempDirectory))
            {
                // A failure here is only logged and construction continues. Later copies into the
                // folder then fail inside ProcessOutboxItems, which marks each such row
                // NetworkFileNotAvailable.
                try
                {
                    Directory.CreateDirectory(m_TempDirectory);
                }
                catch (Exception xcp)
                {
                    Log.WriteFormatted(MYCLASSNAME, "An exception occurred while creating the temporary location.");
                    Log.WriteException(xcp);
                }
            }
        }

        /// <summary>
        /// Chains to the parameterless constructor, then copies the request's instructor, class, ID
        /// and byte limit, starts an empty outbox and file group, and fills the message label.
        /// </summary>
        public frmFileTransferParticipant(MonitorFileTransfer filetransferstate)
            : this()
        {
            // Assign class variables.
            this.Instructor              = filetransferstate.Instructor;
            this.ClassName               = filetransferstate.ClassName;
            this.UniqueID                = filetransferstate.UniqueID;
            this.FileGroup               = new MonitorEventFileGroup();
            this.m_OutboxFiles           = new List<string>();
            // Copied before UpdateCurrentSizeLabel below, which needs the limit to compute the
            // space left.
            this.MaxTotalFileSizeLimit   = filetransferstate.MaxTotalFileSizeLimit;

            // Get our message from the request, if provided.
            // ELSE, use our default.
            if (filetransferstate.InstructorMessage.Length > 0)
            {
                this.Message = filetransferstate.InstructorMessage;
            }
            else
            {
                this.Message = Properties.Resources.PleaseSubmitYourFiles;
            }
            lblMessage.Text = this.Message;

            // The limit is logged in kilobytes by integer division, for example 5242880 bytes
            // shows as 5120KBytes.
            Log.WriteFormatted(MYCLASSNAME, "File Transfer form loaded. \n\tInstructor:" + Instructor + " \n\tClass: " + ClassName + " \n\tID: " + UniqueID + " \n\tMaxFileSizeLimit: " + (MaxTotalFileSizeLimit / 1024) + "KBytes \n\tMessage: " + Message);

            // With an empty outbox the label shows the whole limit, for example 10485760 bytes as
            // 10 MB left.
            UpdateCurrentSizeLabel();
        }

        /// <summary>
        /// Must run off the UI thread: it posts form creation to the UI thread and then blocks in
        /// WaitOne until the form raises its event, so calling it on the UI thread would leave the
        /// posted delegate unable to run. It returns 0, or 900006327 when the second block catches
        /// an exception.
        /// </summary>
        public static int ShowMe(MonitorFileTransfer filetransferstate, ref MonitorEventFileGroup files)
        {
            int nReturnCode = 0;
            frmFileTransferParticipant frm = null;
            try
            {
                // First phase: deal with any form already open. An empty request ID closes it; a
                // different ID closes it so a new one can replace it; the same ID keeps it in frm
                // for reuse.
                if (instance != null)
                {
                    if (filetransferstate.UniqueID == Guid.Empty)
                    {
                        Log.WriteFormatted(MYCLASSNAME, "Closing existing Participant File Transfer form since File Transfer State is 'Off'.");
                        if (instance.InvokeRequired)
                        {
                            // Invoke is synchronous, so the old form has closed and FormClosed has
                            // cleared instance before this thread moves on.
                            voidMethodDel del = new voidMethodDel(instance.CancelAndCloseForm);
                            instance.Invoke(del);
                        }
                        else
                        {
                            instance.CancelAndCloseForm();
                        }
                    }
                    else if ((instance.FileGroup == null ? instance.UniqueID : instance.FileGroup.GroupID) != filetransferstate.UniqueID)
                    {
                        // The ID compared here is FileGroup.GroupID when the form has a group and
                        // UniqueID otherwise; ProcessOutboxItems sets FileGroup to null after a
                        // failed check, which switches this back to UniqueID.
                        Log.WriteFormatted(MYCLASSNAME, "Closing existing Participant File Transfer form to replace with new request.");
                        if (instance.InvokeRequired)
                        {
                            voidMethodDel del = new voidMethodDel(instance.CancelAndCloseForm);
                            instance.Invoke(del);
                        }
                        else
                        {
                            instance.CancelAndCloseForm();
                        }
                    }
                    else
                    {
                        Log.WriteFormatted(MYCLASSNAME, "Found an instance of the Participant File Transfer form for this File Transfer Request");
                        frm = instance;
                    }
                }
            }
            catch (Exception xcp)
            {
                // Errors in the first phase are only logged; frm stays null, so the second phase
                // can still create a fresh form.
                Log.WriteException(xcp);
            }
            try
            {
                // A new form is created only for a non-empty request ID when no matching form was
                // found above.
                if (frm == null && filetransferstate != null && filetransferstate.UniqueID != Guid.Empty)
                {
                    // Created unsignalled and handed to the new form, so WaitOne below blocks
                    // until the form's event handler calls Set.
                    AutoResetEvent myReset = new AutoResetEvent(false);

                    Log.WriteFormatted(MYCLASSNAME, "Creating app new instance of the Participant File Transfer form");
                    frm = null;
                    // Runs on the UI thread. frm is captured and assigned inside it, and this
                    // thread reads frm only after the wait handle is set, which happens from the
                    // form's own event.
                    voidMethodDel d = new voidMethodDel(delegate                
                    {
                        Log.WriteFormatted(MYCLASSNAME, "Invoked the File Request form");
                        
                        frm = new frmFileTransferParticipant(filetransferstate);
                        frm.autoResetEvent = myReset;
                        // The handler fires either from btnSubmit_Click after the outbox was
                        // processed or from FormClosing on a forced close; both release the
                        // waiting thread.
                        frm.RaiseFilesSubmittedEvent += delegate 
                        {
                            Log.WriteFormatted(MYCLASSNAME, "Raised Files Submitted Event Fired. Releasing Wait Handle");
                            frm.autoResetEvent.Set(); 
                        };
                        // Shown modeless; DialogResult therefore only changes when code assigns
                        // it, as btnSubmit_Click does on a successful submit.
                        frm.Show();
                    });
                    // BeginInvoke returns at once, letting this thread reach WaitOne while the UI
                    // thread builds the form.
                    frmMonitorInteraction.Instance.label1.BeginInvoke(d);

                    Log.WriteFormatted(MYCLASSNAME, "Waiting for Wait Handle response");
                    // No timeout: this thread stays blocked until the form submits or is closed
                    // through CancelAndCloseForm.
                    myReset.WaitOne();
                    Log.WriteFormatted(MYCLASSNAME, "Wait Handle released");

                    // OK is set only in btnSubmit_Click after ProcessOutboxItems succeeded, so
                    // FileGroup holds every listed file at this point.
                    if (frm.DialogResult == DialogResult.OK)
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User has acknowledged the form, assigning FileGroup object for submission.");

                        // The caller's ref parameter receives the form's group object and is
                        // stamped with the request ID and the user-cancel flag.
                        files                     = frm.FileGroup;
                        files.RequestID           = filetransferstate.UniqueID;
                        files.UserCanceledRequest = frm.bUSERCANCELED;
                    }
                    else
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User as cancelled/closed the Form without submitting files. DialogResult: " + Enum.GetName(frm.DialogResult.GetType(), frm.DialogResult).ToString());
                        
                        // On any other result the caller's files object is not replaced; only its
                        // UserCanceledRequest flag is updated.
                        files.UserCanceledRequest = frm.bUSERCANCELED;

                        try
                        {
                            // The forced-close path may already have disposed the form, so closing
                            // is attempted only on a live form, marshalled with Invoke when
                            // needed; failures here are ignored.
                            if (!frm.IsDisposed && !frm.Disposing)
                            {
                                if (frm.InvokeRequired)
                                {
                                    voidMethodDel del = new voidMethodDel(frm.CancelAndCloseForm);
                                    frm.Invoke(del);
                                }
                                else
                                {
                                    frm.CancelAndCloseForm();
                                }
                            }
                        }
                        catch { }
                    }
                }
                else if (frm != null && filetransferstate != null && filetransferstate.UniqueID != Guid.Empty)
                {
                    // Reuse path: the form for this request is already showing. It is brought
                    // forward without waiting, files is left untouched and 0 is returned.
                    Log.WriteFormatted(MYCLASSNAME, "Re-using an existing instance of the Participant File Transfer form");
                    if (frm.InvokeRequired)
                    {
                        voidMethodDel del = new voidMethodDel(frm.BringToFront);
                        frm.BeginInvoke(del);
                    }
                    else
                    {
                        frm.BringToFront();
                    }

                    frm.TopMost = true;
                }
                else if (filetransferstate != null && filetransferstate.UniqueID == Guid.Empty)
                {
                    // Close the existing form
                    if (instance != null && instance.InvokeRequired)
                    {
                        // Only reached when the first phase saw no instance or failed. The close
                        // is attempted only when instance is set and InvokeRequired, that is, when
                        // this runs off the UI thread.
                        voidMethodDel del = new voidMethodDel(instance.CancelAndCloseForm);
                        instance.Invoke(del);
                    }

                    Log.WriteFormatted(MYCLASSNAME, "File Request not shown.");
                }
                else
                {
                    Log.WriteFormatted(MYCLASSNAME, "File Request not shown.");
                }
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
                // Any exception in the second phase turns into this error return value.
                nReturnCode = 900006327;
            }
            return nReturnCode;
        }

        /// <summary>
        /// Shows the existing form again for a retry, displaying message over it, and then waits
        /// for the next submit or forced close exactly like ShowMe. It returns 900006327 when no
        /// form exists, when frm is still null after the wait, or on an exception.
        /// </summary>
        public static int ReshowMe(MonitorFileTransfer filetransferstate, ref MonitorEventFileGroup files, string message)
        {
            int nReturnCode = 0;
            try
            {
                if (instance == null)
                {
                    Log.WriteError("File request form does not exist: cannot reshow");
                    return 900006327;
                }

                // Cleared so the value copied into files afterwards reflects only choices made
                // during this reshow.
                instance.bUSERCANCELED = false;

                if (instance != null && filetransferstate.UniqueID != Guid.Empty)
                {
                    AutoResetEvent myReset = new AutoResetEvent(false);

                    Log.WriteFormatted(MYCLASSNAME, "Creating app new instance of the Participant File Transfer form");
                    frmFileTransferParticipant frm = null;
                    // Runs on the UI thread. PrepareForReset clears the raised-event guard and
                    // re-enables the buttons, the new wait handle replaces the old one, and
                    // DialogResult is set to None so an OK left from the earlier submit cannot be
                    // read as a new one.
                    voidMethodDel d = new voidMethodDel(delegate
                    {
                        Log.WriteFormatted(MYCLASSNAME, "Invoked the File Request form for reset");
                        frm = instance;
                        frm.PrepareForReset();
                        frm.bFORCEDCLOSE = false;
                        frm.autoResetEvent = myReset;
                        frm.DialogResult = DialogResult.None;
                        frm.Show();
                        // The message box is modal and owned by the form, so the delegate does not
                        // finish until it is dismissed; the waiting thread is not affected because
                        // it waits for the form's event.
                        MessageBox.Show(frm, message, NordeDor.Monitor.Properties.Resources.NordeDor);
                    });
                    frmMonitorInteraction.Instance.label1.BeginInvoke(d);
                    
                    Log.WriteFormatted(MYCLASSNAME, "Waiting for Wait Handle response");
                    // Released by the same RaiseFilesSubmittedEvent path as in ShowMe; only the
                    // handler attached when ShowMe created the form sets a handle, and it sets
                    // whatever autoResetEvent holds when it runs.
                    myReset.WaitOne();
                    Log.WriteFormatted(MYCLASSNAME, "Wait Handle released");

                    if (frm == null)
                    {
                        Log.WriteError("frm returned in reshowme was null");
                        return 900006327;
                    }

                    if (frm.DialogResult == DialogResult.OK)
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User has acknowledged the form from ReshowMe, assigning FileGroup object for submission.");

                        // Same hand-off as ShowMe: the form's group becomes the caller's files,
                        // stamped with the request ID and the cancel flag.
                        files = frm.FileGroup;
                        files.RequestID = filetransferstate.UniqueID;
                        files.UserCanceledRequest = frm.bUSERCANCELED;

                        nReturnCode = 0;
                    }
                    else
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User as cancelled/closed the Form without submitting files in reshow me. DialogResult: " + Enum.GetName(frm.DialogResult.GetType(), frm.DialogResult).ToString());

                        // Files is not replaced on cancel; only its cancel flag is updated before
                        // the form is closed.
                        files.UserCanceledRequest = frm.bUSERCANCELED;

                        try
                        {
                            if (!frm.IsDisposed && !frm.Disposing)
                            {
                                if (frm.InvokeRequired)
                                {
                                    voidMethodDel del = new voidMethodDel(frm.CancelAndCloseForm);
                                    frm.Invoke(del);
                                }
                                else
                                {
                                    frm.CancelAndCloseForm();
                                }
                            }
                        }
                        catch { }
                    }
                }
                else if(filetransferstate.UniqueID == Guid.Empty)
                {
                    // Close the existing form
                    if (instance != null && instance.InvokeRequired)
                    {
                        // An empty request ID means the request was withdrawn, so the existing
                        // form is closed through the UI thread.
                        voidMethodDel del = new voidMethodDel(instance.CancelAndCloseForm);
                        instance.Invoke(del);
                    }
                }
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
                nReturnCode = 900006327;
            }
            return nReturnCode;
        }

        /// <summary>
        /// Resets the UI to the cancelled state, marks the close as forced and closes the form.
        /// Close runs FormClosing, which now allows it and raises the event at most once, then
        /// FormClosed, which clears instance. Callers on other threads reach it through Invoke
        /// because it touches controls.
        /// </summary>
        public void CancelAndCloseForm()
        {
            try
            {
                if(!IsDisposed && !this.Disposing)
                {
                    // Runs before the flag is set so buttons, rows and FileGroup are already back
                    // in the cancelled state when the close handlers run.
                    PrepareForCancellation();

                    // This lets the Form-Closing event handler
                    // that we want to close because we are
                    // out of bounds.
                    bFORCEDCLOSE = true;

                    // Closes the dialog and releases wait handler in
                    // the ShowMe() method.
                    this.Close();
                }
            }
            catch (Exception xcp)
            {
                Log.WriteFormatted(MYCLASSNAME, "An exception occurred while closing the form");
                Log.WriteException(xcp);
            }
        }

        /// <summary>
        /// Applies one upload event to the progress bar, the label and the affected row. Events are
        /// ignored unless a transfer is in progress, and 0 is returned on every path.
        /// </summary>
        public int UpdateFileTransferUploadStatus(FileTransferUploadData data)
        {
            int nReturnCode = 0;

            if (this.IsFileTransferInProgress)
            {
                FileTransferUploadFileGroup uploadGroup = null;
                FileTransferUploadFile uploadFile = null;

                // Both formats take a file number and a count; the in-progress one shows the
                // number of the file being sent, that is uploaded count plus one.
                string strProgresLabelFormat = Properties.Resources.SubmittingFilesXofY;
                string strProgresCompleteLabelFormat = Properties.Resources.AllXFilesSuccessfullySubmitted;

                switch (data.EventType)
                {
                    // There are X files to submit
                    case FileTranserUploadEventType.EVENTTYPE_FILE_GROUP_QUEUED:
                        // A queued group resets the bar to 0, and the label starts at file 1
                        // because nFilesUploaded plus one gives 1 when none are done, for example
                        // 1 of 3.
                        uploadGroup = data.data as FileTransferUploadFileGroup;
                        if (uploadGroup != null)
                        {
                            pbProgress.Value = 0;
                            // The bar counts bytes for the whole group.
                            pbProgress.Maximum = uploadGroup.nTotalFilesBytes;
                            lbProgress.Text = string.Format(strProgresLabelFormat, uploadGroup.nFilesUploaded + 1, uploadGroup.nFilesCount);
                        }
                        break;
                    
                    // File submissions cancelled
                    case FileTranserUploadEventType.EVENTTYPE_FILE_GROUP_CANCELLED:
                        // The whole group was cancelled, so the rows and buttons go back to their
                        // cancelled state and FileGroup becomes an empty group.
                        PrepareForCancellation();
                        break;
                    
                    // Total number of files have been submitted
                    case FileTranserUploadEventType.EVENTTYPE_FILE_GROUP_COMPLETE:
                        uploadGroup = data.data as FileTransferUploadFileGroup;
                        if (uploadGroup != null)
                        {
                            // ProgressBar.Value throws when set outside Minimum to Maximum, so an
                            // uploaded-byte total larger than the maximum set at queue time is
                            // only logged.
                            try
                            {
                                pbProgress.Value = uploadGroup.nTotalFilesBytesUploaded;
                            }
                            catch (Exception xcp)
                            {
                                Log.WriteException(xcp);
                            }
                            lbProgress.Text = string.Format(strProgresCompleteLabelFormat, uploadGroup.nFilesUploaded);
                            // Shows the success message and then closes the form through
                            // CancelAndCloseForm.
                            PrepareForCompletion();
                        }
                        break;
                    
                    // File is being submitted
                    case FileTranserUploadEventType.EVENTTYPE_FILE_SUBMIT_START:
                        uploadFile = data.data as FileTransferUploadFile;
                        if (uploadFile != null)
                        {
                            // The label names the file being sent and its row switches to
                            // Submitting.
                            lbProgress.Text = string.Format(strProgresLabelFormat, uploadFile.nFilesUploaded + 1, uploadFile.nFilesCount);
                            SetFileUploadStatusInListView(uploadFile, data.EventType);
                        }
                        break;
                    
                    // File submission failed
                    case FileTranserUploadEventType.EVENTTYPE_FILE_SUBMIT_CANCELLED:
                        uploadFile = data.data as FileTransferUploadFile;
                        // A cancelled file fills the bar to its maximum and leaves that row's
                        // status text unchanged.
                        try
                        {
                            pbProgress.Value = pbProgress.Maximum;
                        }
                        catch (Exception xcp)
                        {
                            Log.WriteException(xcp);
                        }
                        break;
                    
                    // File submission Complete
                    case FileTranserUploadEventType.EVENTTYPE_FILE_SUBMIT_COMPLETE:
                        uploadFile = data.data as FileTransferUploadFile;
                        if (uploadFile != null)
                        {
                            try
                            {
                                // After each completed file the bar jumps to its maximum, then the
                                // row is marked Submitted.
                                pbProgress.Value = pbProgress.Maximum;
                            }
                            catch (Exception xcp)
                            {
                                Log.WriteException(xcp);
                            }
                            SetFileUploadStatusInListView(uploadFile, data.EventType);
                        }
                        break;
                    
                    // File could not be uploaded
                    case FileTranserUploadEventType.EVENTTYPE_FILE_NOT_UPLOADED:
                        uploadFile = data.data as FileTransferUploadFile;
                        if (uploadFile != null)
                        {
                            // A file that could not be uploaded empties the bar and marks its row
                            // CouldNotUpload.
                            pbProgress.Value = 0;
                            SetFileUploadStatusInListView(uploadFile, data.EventType);
                        }
                        break;
                    default:
                        break;
                }
            }

            return nReturnCode;
        }

        /// <summary>
        /// Finds the row whose Tag is the MonitorEventFile with the same FileID as the upload
        /// event, sets its Status column, then selects and scrolls to it. The search stops at the
        /// first match, and a null filedata does nothing.
        /// </summary>
        private void SetFileUploadStatusInListView(FileTransferUploadFile filedata, FileTranserUploadEventType FileNoticeType)
        {
            try
            {
                if (filedata != null)
                {
                    foreach (ListViewItem lvi in lvOutbox.Items)
                    {
                        MonitorEventFile attachedfiledata = lvi.Tag as MonitorEventFile;
                        if (attachedfiledata != null)
                        {
                            if (attachedfiledata.FileID.Equals(filedata.gFILEID))
                            {
                                if (FileNoticeType == FileTranserUploadEventType.EVENTTYPE_FILE_SUBMIT_COMPLETE)
                                {
                                    // SubItems[2] is the Status column because rows are built as
                                    // Name, Size, Status in ProcessFilesToAdd.
                                    lvi.SubItems[2].Text = Properties.Resources.Submitted;
                                }
                                else if (FileNoticeType == FileTranserUploadEventType.EVENTTYPE_FILE_SUBMIT_START)
                                {
                                    lvi.SubItems[2].Text = Properties.Resources.Submitting;
                                }
                                else if (FileNoticeType == FileTranserUploadEventType.EVENTTYPE_FILE_NOT_UPLOADED)
                                {
                                    lvi.SubItems[2].Text = Properties.Resources.CouldNotUpload;
                                }

                                // Runs for any matched row, even when the event type set no new
                                // status.
                                ScrollToFileBeingUploaded(lvi);
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
            }
        }

        #region Public Properties

        public string Message
        {
            get { return m_Message; }
            set { m_Message = value; }
        }

        public string Instructor
        {
            get { return m_Instructor; }
            set { m_Instructor = value; }
        }

        public string ClassName
        {
            get { return m_ClassName; }
            set { m_ClassName = value; }
        }

        /// <summary>
        /// Compared with the request ID by ShowMe when the form has no FileGroup.
        /// </summary>
        public Guid UniqueID
        {
            get { return m_UniqueID; }
            set { m_UniqueID = value; }
        }

        /// <summary>
        /// In bytes; compared directly with file lengths in AddFiles and ProcessFilesToAdd.
        /// </summary>
        public int MaxTotalFileSizeLimit
        {
            get { return m_MaxTotalFileSizeLimit; }
            set { m_MaxTotalFileSizeLimit = value; }
        }

        public bool IsFileTransferInProgress
        {
            get { return m_isFileTransferInProgress; }
            set { m_isFileTransferInProgress = value; }
        }


        #endregion

        #region Form and Control Events

        private void frmFileTransferParticipant_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Cleared so the next ShowMe call creates a new form rather than touching a closed
            // one.
            instance = null;

            // The handlers are detached so nothing else on this closed form fires through them.
            this.FormClosed -= frmFileTransferParticipant_FormClosed;
            this.FormClosing -= frmFileTransferParticipant_FormClosing;
            this.Shown -= frmFileTransferParticipant_Shown;
            this.Load -= frmFileTransferParticipant_Load;
        }

        /// <summary>
        /// Every close attempt without bFORCEDCLOSE is cancelled, whatever the CloseReason, so the
        /// title-bar close and Escape leave the form open. On a forced close the submitted event is
        /// raised once to release the waiting thread.
        /// </summary>
        private void frmFileTransferParticipant_FormClosing(object sender, FormClosingEventArgs e)
        {
            Log.WriteFormatted(MYCLASSNAME, "FormClosing() - Close Reason: " + Enum.GetName(e.CloseReason.GetType(), e.CloseReason).ToString() + ", ForcedClosed: " + bFORCEDCLOSE.ToString());

            if (!bFORCEDCLOSE)
            {
                Log.WriteFormatted(MYCLASSNAME, "FormClosing() - Canceled Close.");
                e.Cancel = true;
            }
            else
            {
                // Skipped when a successful submit has already raised the event, so a later forced
                // close does not signal the wait handle a second time.
                if (ct != null && !m_HasRaisedFilesSubmittedEvent)
                {
                    m_HasRaisedFilesSubmittedEvent = true;
                    ct();
                }
            }
        }

        private void frmFileTransferParticipant_Load(object sender, EventArgs e)
        {
            // Ensure our form is in focus
            this.BringToFront();

            // Set on load and cleared again in the Shown handler, so the form only appears on top
            // when it first opens.
            this.TopMost = true;

            if (ModernUIManager.IsWin8AndLauncherVisible())
            {
                // Automatically send a toast if windows is in launcher UI.  The user should already know if they are using the normal UI.
                ModernUIManager.sendToast(Properties.Resources.FileTransferRequest);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            Log.WriteFormatted(MYCLASSNAME, "Add File Button Clicked");
            // A null array makes AddFiles show the Open File dialog, while drag and drop passes
            // the dropped paths instead.
            this.AddFiles(null);
        }

        /// <summary>
        /// Checks whether the outbox is already at its byte limit or file cap before collecting
        /// anything, then gathers paths from the dialog or from a drop and passes them to
        /// ProcessFilesToAdd with the current total. Exceptions are logged and the outbox is left
        /// as it was.
        /// </summary>
        private void AddFiles(string[] files)
        {
            try
            {
                int nCurrentTotalFileSizeInOutbox = CalculateSizeOfCurrentFilesInOutbox();
                // Integer division for the message, for example 10485760 bytes gives 10 and
                // 5000000 gives 4.
                int nMaxOutboxSizeInMB = this.MaxTotalFileSizeLimit / 1048576;

                // The outbox counts as full when it has reached the limit exactly, not only when
                // it goes past it.
                if (nCurrentTotalFileSizeInOutbox >= this.MaxTotalFileSizeLimit)
                {
                    MessageBox.Show(this, string.Format(NordeDor.Monitor.Properties.Resources.ExceededMaximumFileSize, nMaxOutboxSizeInMB), NordeDor.Monitor.Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else if( m_OutboxFiles != null && m_OutboxFiles.Count >= m_MaxTotalFiles)
                {
                    // At this point the count equals the cap, so the message reports the cap that
                    // was reached.
                    MessageBox.Show(this, string.Format(NordeDor.Monitor.Properties.Resources.ExceededMaximumNumberOfFiles, m_OutboxFiles.Count), NordeDor.Monitor.Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    string rejectedFilenames = string.Empty;
                    string[] filenames = null;

                    // If the method was called from the Add Files Button: attempt to show Open File Dialog Control.
                    if (files == null)
                    {
                        OpenFileDialog ofd = new OpenFileDialog();
                        ofd.CheckFileExists = true;
                        ofd.CheckPathExists = true;
                        ofd.DereferenceLinks = true;
                        // Several files can be picked at once, and each is checked on its own in
                        // ProcessFilesToAdd.
                        ofd.Multiselect = true;
                        ofd.SupportMultiDottedExtensions = true;
                        ofd.Title = NordeDor.Monitor.Properties.Resources.SelectFilesToAdd;
                        ofd.ValidateNames = true;
                        ofd.RestoreDirectory = false;
                        ofd.Filter = "All Files (*.*)|*.*";
                        // Opens in the folder last used, which ProcessFilesToAdd updates from the
                        // chosen files.
                        ofd.InitialDirectory = InitialFileDirectory;

                        Log.WriteFormatted(MYCLASSNAME, "Showing the Open File Dialog");
                        if (ofd.ShowDialog(this) == DialogResult.OK)
                        {
                            filenames = ofd.FileNames;
                            // The final true lets the chosen files move InitialFileDirectory.
                            ProcessFilesToAdd(ref nCurrentTotalFileSizeInOutbox, nMaxOutboxSizeInMB, Monitor.Properties.Resources.FileCannotBeAddedForANumberOfReasons, ref rejectedFilenames, filenames, true);
                        }
                        ofd.Dispose();
                    }
                    // Else if the method was called from the Drag and Drop event: process the files.
                    else
                    {
                        filenames = files;
                        // False keeps dropped files from changing the folder the Open File dialog
                        // starts in.
                        ProcessFilesToAdd(ref nCurrentTotalFileSizeInOutbox, nMaxOutboxSizeInMB, Monitor.Properties.Resources.FileCannotBeAddedForANumberOfReasons, ref rejectedFilenames, filenames, false);
                    }
                }
            }
            catch (Exception xcp)
            {
                Log.WriteFormatted(MYCLASSNAME, "An error occurred while attempting to add app file to the outbox");
                Log.WriteException(xcp);
            }
        }

        /// <summary>
        /// Checks each path in turn: it must exist, be readable and non-empty, fit the remaining
        /// bytes, not already be listed and fit under the cap. Each accepted file becomes a list
        /// row tagged with a MonitorEventFile; each rejected one adds a line to rejectedfilenames.
        /// The running total comes in by ref, so files earlier in the same batch count against
        /// later ones.
        /// </summary>
        private void ProcessFilesToAdd(ref int nCurrentTotalFileSizeInOutbox, int maxfilesizeMB, string message, ref string rejectedfilenames, string[] filenames, bool UpdateInitialFileDirectory)
        {
            int nFileIndex = 0;
            foreach (string file in filenames)
            {
                FileInfo fi = new FileInfo(file);
                bool blockAdd = false;
                if(UpdateInitialFileDirectory && !blockAdd)
                {
                    // Each file overwrites the value, so after a multi-file pick the folder of the
                    // last file wins.
                    InitialFileDirectory = fi.Directory.FullName;
                    Log.WriteFormatted(MYCLASSNAME, string.Format("Updated the Open File Dialog's initial file directory. Directory Path: {0} ", InitialFileDirectory));
                }

                // Kilobytes here use integer division, for example 1536 bytes is logged as 1.
                Log.WriteFormatted(MYCLASSNAME, string.Format("Examining file. Size: {0} KBytes - File Path: {1} ", (fi.Exists ? fi.Length / 1024 : 0).ToString(), fi.FullName));

                if (fi.Exists)
                {
                    Log.WriteFormatted(MYCLASSNAME, string.Format("Verified the file exists. File Name: {0} ", fi.Name));

                    bool isFileReadable = true;
                    // Only non-empty files are probed; a 0-byte file goes straight to the
                    // rejection list as "0 Byte".
                    if (fi.Length > 0)
                    {
                        try
                        {
                            // Opening and closing a read stream at once tests access without
                            // reading any content.
                            using (FileStream fs = fi.OpenRead())
                            {
                                fs.Close();
                            }
                        }
                        catch (Exception xcp)
                        {
                            isFileReadable = false;
                            // A locked file gets its own message box and continue skips it, so it
                            // is left off the rejection summary and nFileIndex is not advanced for
                            // it.
                            if (xcp.Message.ToLower().Contains("because it is being used by another process"))
                            {
                                MessageBox.Show(string.Format(Properties.Resources.FileIsInUse, fi.Name), Properties.Resources.Error, MessageBoxButtons.OK);
                                Log.WriteFormatted(MYCLASSNAME, "An error occurred while attempting to pre-read the file.");
                                Log.WriteException(xcp);
                                continue;
                            }
                            else
                            {
                                // Any other read failure leaves isFileReadable false, and the file
                                // is listed below as Unreadable.
                                Log.WriteFormatted(MYCLASSNAME, "An error occurred while attempting to pre-read the file.");
                                Log.WriteException(xcp);
                            }
                        }
                    }
                    else
                    {
                        isFileReadable = false;
                    }

                    // The checks run in a fixed order and only the first failing one is reported
                    // for a file.
                    if (!isFileReadable)
                    {
                        // Add file to rejection list.
                        if (fi.Length > 0)
                        {
                            rejectedfilenames = rejectedfilenames + string.Format("\n\t{0} - Unreadable", fi.Name);
                        }
                        else
                        {
                            rejectedfilenames = rejectedfilenames + string.Format("\n\t{0} - 0 Byte", fi.Name);
                        }

                        Log.WriteFormatted(MYCLASSNAME, string.Format("Rejecting file. Reason: File Unreadable. Size: {0} KBytes - File Name: {1} - Index: {2}", (fi.Length / 1024).ToString(), fi.Name, nFileIndex));
                    }
                    // Else: Verify that the file would not exceed the Max Outbox Size, Max File Size, Duplication or Count Limit
                    else if (nCurrentTotalFileSizeInOutbox + fi.Length > MaxTotalFileSizeLimit)
                    {
                        // Reached when the running total plus this file would pass the limit;
                        // equality is allowed. With a 10485760-byte limit and 9437184 already
                        // used, a 1048576-byte file fits exactly, while one byte more is rejected.
                        Log.WriteFormatted(MYCLASSNAME, string.Format("Rejecting file. Reason: The file is too large. Size: {0} KBytes - File Name: {1} - Index:{2}", (fi.Length / 1024).ToString(), fi.Name, nFileIndex));
                        rejectedfilenames = rejectedfilenames + string.Format("\n\t{0} - Violates total size limit if included", fi.Name);
                    }
                    else if (m_OutboxFiles != null && m_OutboxFiles.Contains(fi.FullName))
                    {
                        // Duplicates are found by full path with List.Contains, which compares
                        // strings by exact, case-sensitive equality.
                        Log.WriteFormatted(MYCLASSNAME, string.Format("Rejecting file. Reason: File is app duplicate. Size: {0} KBytes - File Name: {1} - Index: {2}", (fi.Length / 1024).ToString(), fi.Name, nFileIndex));
                        rejectedfilenames = rejectedfilenames + string.Format("\n\t{0} - Already Added", fi.Name);
                    }
                    else if (m_OutboxFiles != null && m_OutboxFiles.Count >= m_MaxTotalFiles)
                    {
                        // Checked per file, so once a batch fills the outbox to the cap the rest
                        // of that batch is rejected.
                        Log.WriteFormatted(MYCLASSNAME, string.Format("Rejecting file. Reason: Adding it would exceed the maximum file count. Size: {0} KBytes - File Name: {1} - Index: {2}", (fi.Length / 1024).ToString(), fi.Name, nFileIndex));
                        rejectedfilenames = rejectedfilenames + string.Format("\n\t{0} - Too many files.", fi.Name);
                    }
                    else
                    {
                        // Create our memory-based representation of the file we'll be adding to the outbox.
                        MonitorEventFile data = new MonitorEventFile(fi.Name, fi.FullName, "ModeratorLocation", Convert.ToInt32(fi.Length));
                        // The length fits in an int here because the size check above rejected any
                        // file larger than the int byte limit.
                        nCurrentTotalFileSizeInOutbox = nCurrentTotalFileSizeInOutbox + data.Length;

                        // The size is first cut to whole kilobytes. At 1024 KB or more it is shown
                        // in MB rounded to two places, otherwise in KB with a minimum of 1: for
                        // example 1536000 bytes is 1500 KB and shows as 1.46MB, while 500 bytes is
                        // 0 KB and shows as 1KB.
                        double fFileSizeInKb = (int)(fi.Length / 1024);
                        string strFileSize = "0KB";
                        if (fFileSizeInKb >= 1024)
                        {
                            fFileSizeInKb = fFileSizeInKb / 1024;
                            strFileSize = string.Format("{0}MB", Math.Round(fFileSizeInKb, 2));
                        }
                        else
                        {
                            if (fFileSizeInKb < 1)
                            {
                                fFileSizeInKb = 1;
                            }
                            strFileSize = string.Format("{0}KB", (int)fFileSizeInKb);
                        }

                        // Build our ListViewItem
                        // Order is important: Name, Size, Status
                        ListViewItem lvi = new ListViewItem(new string[] { fi.Name, strFileSize, Properties.Resources.Ready });
                        Log.WriteFormatted(MYCLASSNAME, string.Format("Added file to the Outbox. Current OutboxSize: {0} KBtyes - Name: {1} - Index: {2}", (nCurrentTotalFileSizeInOutbox / 1024).ToString(), fi.Name, nFileIndex));
                        
                        // The full path kept here is what btnRemove_Click removes from
                        // m_OutboxFiles.
                        lvi.ToolTipText = fi.FullName;
                        lvi.Tag = data; // Used to attach the Memory Reference for our outbox data
                        // Using FileID as the item name lets ProcessOutboxItems find the row by
                        // key through lvOutbox.Items[FileID].
                        lvi.Name = data.FileID.ToString();

                        lvOutbox.Items.Add(lvi);
                        // Added together with the row so the duplicate and count checks see the
                        // new file right away.
                        m_OutboxFiles.Add(fi.FullName);
                    }
                }
                nFileIndex++;
            }

            // If the nCurrentSizeLimit is greater, show the message that contains an array containing the filenames that would exceed the limit.
            UpdateCurrentSizeLabel();

            // A single message box lists every rejection of the batch, formatted with the limit in
            // MB as {0} and the list as {1}.
            if (rejectedfilenames.Length > 0)
            {
                string msg = string.Empty;
                // Lists of 256 characters or more are cut to their first 255 characters plus "..."
                // for the dialog, for example 300 characters shows 255; the log line below keeps
                // the full list.
                if (rejectedfilenames.Length >= 256)
                {
                    msg = string.Format(message, maxfilesizeMB, rejectedfilenames.Substring(0, 255) + "...");
                }
                else
                {
                    msg = string.Format(message, maxfilesizeMB, rejectedfilenames);
                }
                Log.WriteFormatted(MYCLASSNAME, string.Format(message, maxfilesizeMB, rejectedfilenames));
                MessageBox.Show(this, msg, NordeDor.Monitor.Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// After the user confirms, the outbox is turned into FileGroup. On success the form enters
        /// the in-progress state, sets DialogResult to OK and raises the submitted event once to
        /// release ShowMe or ReshowMe. On failure the form is reset and the rows keep the error
        /// statuses written by ProcessOutboxItems.
        /// </summary>
        private void btnSubmit_Click(object sender, EventArgs e)
        {
            Log.WriteFormatted(MYCLASSNAME, "User clicked Submit button.");
            if (lvOutbox.Items.Count > 0)
            {
                DialogResult dr = MessageBox.Show(this, string.Format(Monitor.Properties.Resources.AreYouReadyToSubmitXFiles, lvOutbox.Items.Count), NordeDor.Monitor.Properties.Resources.MonitorFileRequest, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (dr == DialogResult.Yes)
                {
                    // Process Items in the Lisitem. IF we are unable to process an item, don't continue.
                    if (ProcessOutboxItems())
                    {
                        // Reset our state.
                        PrepareForSubmission();

                        Log.WriteFormatted(MYCLASSNAME, "Processed files for submission, hiding form");
                        // Set before the event is raised so the released thread reads OK when it
                        // checks DialogResult.
                        this.DialogResult = DialogResult.OK;

                        if (ct != null && !m_HasRaisedFilesSubmittedEvent)
                        {
                            m_HasRaisedFilesSubmittedEvent = true;
                            ct();
                        }

                    }
                    else
                    {
                        // PrepareForReset puts only Submitted and Submitting rows back to Ready,
                        // so error statuses such as FileDoesNotExist stay visible for the user to
                        // fix.
                        PrepareForReset();
                        Log.WriteFormatted(MYCLASSNAME, "Could not process all files for submission. We will notify the User and ask them to re-evaluate the current files and try again.");
                        MessageBox.Show(this, Properties.Resources.ErrorsDetectedInFilesToUpload, Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
            }
            else
            {
                MessageBox.Show(this, Monitor.Properties.Resources.NoFilesToSubmit, Monitor.Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Acts on the static instance, not necessarily this object, marshalling to the UI thread
        /// when needed. It does nothing when no form is open and ignores any exception.
        /// </summary>
        public void InvokeCancelAndCloseForm()
        {
            Log.WriteFormatted(MYCLASSNAME, "InvokeCancelAndCloseForm() - Called.");
            try
            {
                if (instance != null)
                {
                    if (instance.InvokeRequired)
                    {
                        voidMethodDel del = new voidMethodDel(instance.CancelAndCloseForm);
                        instance.Invoke(del);
                    }
                    else
                    {
                        instance.CancelAndCloseForm();
                    }
                }
            }
            catch { }

        }

        /// <summary>
        /// Returns true only when the user chooses Retry after a communication error. Any other
        /// error code gets an OK box, closes the form and returns false; declining a communication
        /// retry twice also closes the form.
        /// </summary>
        public bool ShowTransferRetryNotice(int nInRetCode)
        {
            bool retry = false;
            DialogResult answer = DialogResult.OK;
            if (Errors.IsCommunicationError(nInRetCode))
            {
                string localizedString = string.Empty;
                // The code's localized text is looked up through Errors.getMessage; when it comes
                // back empty a generic message formatted with the code is used instead.
                localizedString = Errors.getMessage(nInRetCode, 6162);
                if (localizedString.Length == 0)
                {
                    localizedString = string.Format(Properties.Resources.CommunicationErrorInterruptedFileSubmittion, nInRetCode);
                }

                answer = System.Windows.Forms.MessageBox.Show(this, string.Format(Properties.Resources.RetryAfterError, localizedString), NordeDor.Monitor.Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Stop, System.Windows.Forms.MessageBoxDefaultButton.Button1);
            }
            else
            {
                answer = MessageBox.Show(this, string.Format(Properties.Resources.UnexpectedErrorOccurredDuringFileSend, nInRetCode), NordeDor.Monitor.Properties.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1);
                Log.WriteFormatted(MYCLASSNAME, string.Format("ShowTransferRetryNotice() - The user has been notified of unexpected error {0} and now closing the form.", nInRetCode));
                InvokeCancelAndCloseForm();
                return false;
            }

            // Choosing Cancel brings up a second Retry/Cancel prompt, so a single Cancel does not
            // give up on the submission.
            if (answer == System.Windows.Forms.DialogResult.Cancel)
            {
                answer = System.Windows.Forms.MessageBox.Show(this, Properties.Resources.ModeratorWillNotReceiveSubmittedFileRetry, NordeDor.Monitor.Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.RetryCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
            }

            // Only Retry counts; Cancel on the second prompt closes the form before false is
            // returned.
            retry = (answer == System.Windows.Forms.DialogResult.Retry);
            if (retry == false)
            {
                Log.WriteFormatted(MYCLASSNAME, string.Format("ShowTransferRetryNotice() - The user declined to retry the file submission. Closing the form."));
                InvokeCancelAndCloseForm();
            }
            return retry;
        }

        /// <summary>
        /// Behaviour depends on the button's text. When it reads "cancel" in any case, a running
        /// transfer is cancelled on confirmation and otherwise the whole request is abandoned on
        /// confirmation. Any other text closes the form at once with bUSERCANCELED set.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Log.WriteFormatted(MYCLASSNAME, "User clicked Cancel button.");
            if (btnCancel.Text.ToLower() == "cancel")
            {
                if (this.IsFileTransferInProgress)
                {
                    DialogResult dr = MessageBox.Show(this, Properties.Resources.AreYouSureYouWantToCancelTheFileRequest, Properties.Resources.MonitorFileRequest, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (dr == DialogResult.Yes)
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User confirmed cancellation of current File Request.");
                        // The count is 0 or 1 on the first two confirmed cancellations, which only
                        // stop the upload and keep the form; from the third it is 2 and the form
                        // closes.
                        if (m_CancellationCount < 2)
                        {
                            this.bUSERCANCELED = true;
                            PrepareForCancellation();
                            m_CancellationCount++;
                        }
                        else
                        {
                            CancelAndCloseForm();
                        }
                    }
                }
                else
                {
                    DialogResult dr;
                    // The question depends on whether files are waiting in the outbox; either Yes
                    // marks the request as user-cancelled and closes the form.
                    if (this.lvOutbox.Items.Count > 0)
                    {
                        dr = MessageBox.Show(this, Properties.Resources.YouHaveFilesPendingSubmission, Properties.Resources.MonitorFileRequest, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dr == DialogResult.Yes)
                        {
                            this.bUSERCANCELED = true;
                            Log.WriteFormatted(MYCLASSNAME, "User confirmed cancellation of current File Request.");
                            CancelAndCloseForm();
                        }
                        else
                        {
                            Log.WriteFormatted(MYCLASSNAME, "User selected no when asked to confirm cancellation of the current File Request.");
                            return;
                        }
                    }
                    else
                    {
                        dr = MessageBox.Show(this, Properties.Resources.YouHaveChosenNotToSubmitFiles, Properties.Resources.MonitorFileRequest, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dr == DialogResult.Yes)
                        {
                            this.bUSERCANCELED = true;
                            Log.WriteFormatted(MYCLASSNAME, "User confirmed cancellation of current File Request.");
                            CancelAndCloseForm();
                        }
                        else
                        {
                            Log.WriteFormatted(MYCLASSNAME, "User selected no when asked to confirm cancellation of the current File Request.");
                        }
                    }
                }
            }
            else
            {
                this.bUSERCANCELED = true;
                Log.WriteFormatted(MYCLASSNAME, "User clicked Close button.");
                CancelAndCloseForm();
            }
        }

        /// <summary>
        /// Each selected row is removed from the list and its path from m_OutboxFiles, then the
        /// space-left label is recomputed from the rows that remain.
        /// </summary>
        private void btnRemove_Click(object sender, EventArgs e)
        {
            if (lvOutbox.SelectedItems.Count > 0)
            {
                foreach (ListViewItem lvi in lvOutbox.SelectedItems)
                {
                    Log.WriteFormatted(MYCLASSNAME, "Removed file " + lvi.Text);
                    if (lvi.ToolTipText.Length > 0)
                    {
                        m_OutboxFiles.Remove(lvi.ToolTipText);
                    }
                    lvi.Remove();
                }
                UpdateCurrentSizeLabel();
            }
        }

        private void lvOutbox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lvOutbox.SelectedItems.Count > 0)
            {
                // Selections made during a transfer keep Remove disabled, so the outbox cannot
                // change while files are being sent.
                btnRemove.Enabled = !IsFileTransferInProgress;
            }
            else
            {
                btnRemove.Enabled = false;
            }
        }

        /// <summary>
        /// The drop is accepted as soon as any dragged path is an existing file. File.Exists is
        /// false for folders, so a drag of folders alone leaves the effect at None.
        /// </summary>
        private void lvOutbox_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop, false))
            {
                string[] fileNames = (string[])e.Data.GetData(DataFormats.FileDrop, false);
                if (fileNames != null && fileNames.Length > 0)
                {
                    foreach (string filename in fileNames)
                    {
                        try
                        {
                            if (File.Exists(filename))
                            {
                                e.Effect = DragDropEffects.All;
                                break;
                            }
                        }
                        catch { }
                    }
                }
            }
        }

        /// <summary>
        /// Dropped paths go through AddFiles, which applies the same limits and checks as the Add
        /// button.
        /// </summary>
        private void lvOutbox_DragDrop(object sender, DragEventArgs e)
        {
            try
            {
                if (e.Data.GetDataPresent(DataFormats.FileDrop))
                {
                    string[] files = (string[])e.Data.GetData(DataFormats.FileDrop, false);
                    if (files != null && files.Length > 0)
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User initiated app drop operations. Files: " + files.Length);
                        AddFiles(files);
                    }
                    else
                    {
                        Log.WriteFormatted(MYCLASSNAME, "User initiated app drop operations but there were no files to process.");
                    }
                }
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
            }
        }

        /// <summary>
        /// Builds FileGroup from the listed rows. Each file must still exist, must not carry the
        /// Offline attribute, is decrypted if it carries Encrypted, and is copied to the temp
        /// folder if it lives on a network path or drive. A failed check writes the reason into the
        /// row's Status column and makes the result false; any failure discards the whole group.
        /// </summary>
        private bool ProcessOutboxItems()
        {
            bool isSuccessful = true;

            Log.WriteFormatted(MYCLASSNAME, "Processing files in the Outbox for Submission.");
            // Normally already created by the constructor or by PrepareForCancellation; it can be
            // null after an earlier failed run or a reset.
            if (FileGroup == null)
            {
                FileGroup = new MonitorEventFileGroup();
            }

            foreach (ListViewItem lvi in lvOutbox.Items)
            {
                try
                {
                    MonitorEventFile file = null;

                    file = lvi.Tag as MonitorEventFile;
                    if (file != null)
                    {
                        bool isReady = true;

                        FileInfo fileInfo = new FileInfo(file.FilePath);
                        bool isNetworkDrive = false;
                        DriveInfo dInfo = null;

                        if (file.FilePath.StartsWith(@"\\") || file.FilePath.ToLower().StartsWith("file://"))
                        {
                            isNetworkDrive = true;
                            Log.WriteFormatted(MYCLASSNAME, string.Format("Determined file ({0}) is from app network path and is not app mounted network drive.", file.FilePath));
                        }
                        else
                        {
                            try
                            {
                                // The first character of the path is taken as the drive letter,
                                // for example "D" for "D:\docs\a.txt"; if DriveInfo rejects it,
                                // dInfo stays null and the network-drive test below cannot apply.
                                dInfo = new DriveInfo(file.FilePath.Substring(0, 1));
                            }
                            catch (Exception xcp)
                            {
                                Log.WriteFormatted(MYCLASSNAME, string.Format("Unable to determine the root drive letter for the file. {0}", file.FilePath));
                                Log.WriteException(xcp);
                            }
                        }

                        // Determine if the file is okay for submission.
                        // If file exists
                        if (isReady && !fileInfo.Exists)
                        {
                            // A file removed since it was added stops here, and its row shows
                            // FileDoesNotExist.
                            isReady = false;
                            Log.WriteFormatted(MYCLASSNAME, string.Format("File is offline ({0}). Skipping submission of the file.", file.FilePath));
                            ListViewItem lviTarget = lvOutbox.Items[file.FileID.ToString()];
                            if (lviTarget != null)
                            {
                                lviTarget.SubItems[2].Text = Properties.Resources.FileDoesNotExist;
                            }
                            isSuccessful = false;
                        }
                        // Is File Available in the local File System
                        if ( isReady && (fileInfo.Attributes & FileAttributes.Offline) == FileAttributes.Offline)
                        {
                            // The Offline attribute marks a file whose data is not available
                            // locally right now, so it is skipped rather than read.
                            isReady = false;
                            Log.WriteFormatted(MYCLASSNAME, string.Format("File is offline ({0}). Skipping submission of the file.", file.FilePath));
                            ListViewItem lviTarget = lvOutbox.Items[file.FileID.ToString()];
                            if (lviTarget != null)
                            {
                                lviTarget.SubItems[2].Text = Properties.Resources.FileOffline;
                            }
                            isSuccessful = false;
                        }
                        // If file is encrypted, decrypt it.
                        if (isReady && (fileInfo.Attributes & FileAttributes.Encrypted) == FileAttributes.Encrypted)
                        {
                            try
                            {
                                Log.WriteFormatted(MYCLASSNAME, string.Format("Decrypting file ({0}).", file.FilePath));
                                // FileInfo.Decrypt removes encryption from the file itself on
                                // disk, not from a copy.
                                fileInfo.Decrypt();
                            }
                            catch (Exception xcp)
                            {
                                isReady = false;
                                Log.WriteFormatted(MYCLASSNAME, string.Format("Failed to decrypt file ({0}). Skipping submission of the file.", file.FilePath));
                                Log.WriteException(xcp);
                                ListViewItem lviTarget = lvOutbox.Items[file.FileID.ToString()];
                                if (lviTarget != null)
                                {
                                    lviTarget.SubItems[2].Text = Properties.Resources.FileIsEncrypted;
                                }
                                isSuccessful = false;
                            }
                        }
                        // If the file is on a network drive copy the file to the local temporary location.
                        if (isReady)
                        {
                            // Files on UNC paths, or on ready drives of type Network or Unknown,
                            // are copied locally; a drive that is not ready keeps its file at the
                            // original path.
                            if (isNetworkDrive || (dInfo != null && dInfo.IsReady && (dInfo.DriveType == DriveType.Network || dInfo.DriveType == DriveType.Unknown)))
                            {
                                try
                                {
                                    // The copy is named by FileID in the temp folder and
                                    // overwrites any earlier copy. FilePath is repointed to the
                                    // copy only after File.Copy succeeds.
                                    string newTmpPath = string.Format("{0}\\{1}", m_TempDirectory, file.FileID.ToString());
                                    Log.WriteFormatted(MYCLASSNAME, string.Format("The file ({0}) is on app network drive. Attempting to copy to the local NordeDor tmp directory ({1}).", file.FilePath, newTmpPath));
                                    System.IO.File.Copy(file.FilePath, newTmpPath, true);
                                    file.FilePath = newTmpPath;
                                }
                                catch (Exception xcp)
                                {
                                    isReady = false;
                                    Log.WriteFormatted(MYCLASSNAME, string.Format("Failed to copy file ({0}) from the network drive to the local NordeDor tmp directory ({1}). Skipping submission of the file.", file.FilePath, m_TempDirectory));
                                    Log.WriteException(xcp);
                                    ListViewItem lviTarget = lvOutbox.Items[file.FileID.ToString()];
                                    if (lviTarget != null)
                                    {
                                        lviTarget.SubItems[2].Text = Properties.Resources.NetworkFileNotAvailable;
                                    }
                                    isSuccessful = false;
                                }
                            }
                        }

                        if (isReady)
                        {
                            // Only files that passed every check join the group, but the group
                            // survives only when no row failed.
                            FileGroup.Add(file);
                        }
                    }
                }
                catch (Exception xcp)
                {
                    // An exception thrown for a row is logged, that row is left out of the group
                    // and the loop moves on to the next row.
                    Log.WriteException(xcp);
                }
            }

            if (!isSuccessful)
            {
                // Dropping the group means a partial set is never submitted; btnSubmit_Click then
                // resets the form for the user to fix the outbox.
                FileGroup = null;
            }

            return isSuccessful;
        }

        /// <summary>
        /// Puts every row back to Ready, marks the transfer as running and disables everything
        /// except Cancel. The bar is reset to a range of 0 to 100 until the group-queued event sets
        /// the byte total as its maximum.
        /// </summary>
        private void PrepareForSubmission()
        {
            try
            {
                // Reset the UI prior to a new submission
                // There is no way to know if the file
                // already exists but has proceeded through
                // the submission steps prior.
                ResetFileStatuses();

                IsFileTransferInProgress = true;
                Log.WriteFormatted(MYCLASSNAME, "Preparing for submission.");
                btnSubmit.Enabled = false;
                btnCancel.Enabled = true;
                btnAdd.Enabled = false;
                btnRemove.Enabled = false;
                pbProgress.Value = 0;
                pbProgress.Maximum = 100;
                pbProgress.Visible = true;
                lbProgress.Visible = true;
                lbProgress.Text = Properties.Resources.PreparingToSubmitFiles;

                bCANCELTRANSFER = false;
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
            }
        }

        /// <summary>
        /// Returns the form to an editable state after a cancelled transfer: Submit and Add are
        /// enabled, the label reads SubmissionCancelled and every row reads Ready. FileGroup is
        /// replaced by an empty group so the next submit rebuilds it from the rows; any exception
        /// here is ignored.
        /// </summary>
        private void PrepareForCancellation()
        {
            try
            {
                IsFileTransferInProgress = false;
                bCANCELTRANSFER = true;

                btnSubmit.Enabled = true;
                btnAdd.Enabled = true;
                pbProgress.Visible = false;
                pbProgress.Value = 0;
                pbProgress.Maximum = 100;
                lbProgress.Visible = true;
                lbProgress.Text = Properties.Resources.SubmissionCancelled;

                // Assign new copies of file references.
                foreach (ListViewItem lvi in lvOutbox.Items)
                {
                    MonitorEventFile data = lvi.Tag as MonitorEventFile;
                    if (data != null)
                    {
                        // Each row's Tag is replaced with what its Copy method returns, so the
                        // next submission starts from these objects rather than from the ones
                        // handed out for the cancelled one.
                        lvi.Tag = data.Copy();
                    }

                    lvi.SubItems[2].Text = Properties.Resources.Ready;
                }

                FileGroup = new MonitorEventFileGroup();
            }
            catch { }
        }

        /// <summary>
        /// Locks Submit and Add, shows the success message modally and then closes the form through
        /// CancelAndCloseForm. The submitted event already fired on submit, so FormClosing does not
        /// raise it again.
        /// </summary>
        private void PrepareForCompletion()
        {
            try
            {
                IsFileTransferInProgress = false;
                Log.WriteFormatted(MYCLASSNAME, "Preparing for completion of File Submission.");
                btnSubmit.Enabled = false;
                btnAdd.Enabled = false;
                btnCancel.Name = Properties.Resources.Close;
                lbProgress.Visible = true;
                pbProgress.Visible = true;
                MessageBox.Show(this, Properties.Resources.AllFileSuccessfullySubmitted, Properties.Resources.MonitorFileRequest, MessageBoxButtons.OK, MessageBoxIcon.Information);
                CancelAndCloseForm();
            }
            catch (Exception xcp)
            {
                Log.WriteException(xcp);
            }
        }

        /// <summary>
        /// Used by ReshowMe and by a failed submit. It clears the in-progress, cancel and
        /// forced-close flags and the event guard, so closing is blocked again and the event can
        /// fire once more. It also re-enables the buttons, hides the progress display and discards
        /// FileGroup.
        /// </summary>
        private void PrepareForReset()
        {
            IsFileTransferInProgress = false;
            m_HasRaisedFilesSubmittedEvent = false;
            bCANCELTRANSFER = false;

            btnSubmit.Enabled = true;
            btnCancel.Enabled = true;
            btnAdd.Enabled = true;
            btnRemove.Enabled = true;
            pbProgress.Visible = false;
            lbProgress.Visible = false;
            lbProgress.Text = string.Empty;

            FileGroup = null;

            bFORCEDCLOSE = false;

            // Reset the status of files that were submitted or being submitted.
            foreach (ListViewItem lvi in lvOutbox.Items)
            {
                try
                {
                    // Only rows reading Submitted or Submitting, compared without regard to case,
                    // return to Ready, so rows showing an error keep their text.
                    if (lvi.SubItems[2].Text.Equals(Properties.Resources.Submitted, StringComparison.OrdinalIgnoreCase) || lvi.SubItems[2].Text.Equals(Properties.Resources.Submitting, StringComparison.OrdinalIgnoreCase))
                    {
                        lvi.SubItems[2].Text = Properties.Resources.Ready;
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// Sets every row's Status column to Ready; a row without that column is skipped.
        /// </summary>
        private void ResetFileStatuses()
        {
            foreach (ListViewItem lvi in lvOutbox.Items)
            {
                try
                {
                    lvi.SubItems[2].Text = Properties.Resources.Ready;
                }
                catch { }
            }
        }

        private void ScrollToFileBeingUploaded(ListViewItem lvi)
        {
            // The selection is cleared first so only the row now being uploaded is selected.
            lvOutbox.SelectedItems.Clear();
            lvi.Selected = true;
            lvi.EnsureVisible();
        }

        /// <summary>
        /// Adds up the Length of every row's MonitorEventFile in an int, so the total is in bytes
        /// like MaxTotalFileSizeLimit.
        /// </summary>
        private int CalculateSizeOfCurrentFilesInOutbox()
        {
            int nCurrentSize = 0;
            foreach (ListViewItem lvi in lvOutbox.Items)
            {
                MonitorEventFile file = lvi.Tag as MonitorEventFile;
                if (file != null)
                {
                    nCurrentSize += file.Length;
                }
            }

            return nCurrentSize;
        }

        private void UpdateCurrentSizeLabel()
        {
            int cursize = CalculateSizeOfCurrentFilesInOutbox();
            double leftsizeinB = this.MaxTotalFileSizeLimit - cursize;
            // The remaining bytes are shown in MB rounded to one decimal place: with a
            // 10485760-byte limit and 4000000 used, 6485760 bytes gives 6.2.
            leftsizeinB = Math.Round(leftsizeinB / 1048576, 1);
            lblSizeLimit.Text = string.Format(Properties.Resources.YouHaveXmbLeftToSend, leftsizeinB);
        }
        #endregion

        private void frmFileTransferParticipant_Shown(object sender, EventArgs e)
        {
            // Clears the TopMost set during Load once the form is visible, so it stays in front at
            // first without pinning itself above other windows.
            TopMost = false;
        }
    }
}
