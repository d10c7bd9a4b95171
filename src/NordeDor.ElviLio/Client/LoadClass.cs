/*
 * Parses one launch command line, split on "/", into the session options that the client reads
 * through this object's properties. When the text before the first "/" is empty, each later
 * segment is read as a flag, either a two-character prefix with an argument or a single letter.
 * When that text names an existing file, the file is recorded, a ".dlnk" link is expanded into
 * class and connection details, and the "p" and "s" flags are checked. Bad input usually ends
 * parsing early, with isError set and errorMsg filled. Setting SynchOffset or BoardIndex,
 * including during parsing, marks bUpdate, so Save writes those values to the registry under
 * strDataKey along with a "Set" marker that RegInUse reads back.
 */
using System;
using System.Management;
using System.IO;

using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Controls;
using Microsoft.Win32;

namespace NordeDor.ElviLio.Client
{
    public class LoadClass
    {
        /// <summary>
        /// Set to true when the constructor stops on bad input; the caller checks it after
        /// construction, since errorMsg can stay empty (see the empty-segment case).
        /// </summary>
        public bool isError = false;
        public string errorMsg = "";
        /// <summary>
        /// Raised by the SynchOffset and BoardIndex setters, including while the constructor parses
        /// "s " and "i ", and cleared by Save after it writes.
        /// </summary>
        public bool bUpdate = false;
        public string strFileOpen = "";
        public string strUserID = "", strPassword = "";
        public bool isShared = false;
        public Guid gClassID = Guid.Empty;
        /// <summary>
        /// Filled from the "r " argument; once it is non-empty, HasAttachWithGuid is true, which
        /// forces HasLogin to false.
        /// </summary>
        private Guid gSignOnGuid = Guid.Empty;
        public string strConnectionString = string.Empty;
        public string strClassName = string.Empty;
        public string strNotebookOwner = string.Empty;
        /// <summary>
        /// Taken from the "l " argument; it stays 0, which means mic, when that argument is not an
        /// integer.
        /// </summary>
        private int nMediaType;
        private bool bStartAudio;
        private bool bKillQuietlyOnSessEnd = false;
        private bool bHasAutoJoin;
        private bool bHasAutoStart;
        private bool bHasFile;
        private bool bTerminateSessionOnClose = false;
        private bool bFullScreenMode;
        private bool bAllowAudio;
        private bool bAudioCapture;
        private bool bLMaster;
        private bool bRequiresSignOn;
        private bool bPPtOpen;
        private bool bPPtSession;
        private NoteBook tmpBook;
        private string tmpName = string.Empty;

        private int _SynchOffset;
        /// <summary>
        /// Defaults to 1, so Save writes 1 unless "i " or the setter changed it.
        /// </summary>
        private int _BoardIndex = 1;
        public bool KillingSessionQuietly = false;

        //True if we are sharing the session's audio and recording it to the note.
        public bool AudioCapture
        {
            get
            {
                return bAudioCapture;
            }
            set
            {
                bAudioCapture = value;
            }
        }

        // 1 = sharing computer audio
        // 0 or anything else = sharing mic
        public int MediaType
        {
            get
            {
                return nMediaType;
            }
        }

        public int SynchOffset
        {
            get
            {
                return _SynchOffset;
            }
            set
            {
                _SynchOffset = value;
                // Marks the object dirty so the next Save persists the new offset.
                bUpdate = true;
            }
        }

        public int BoardIndex
        {
            get
            {
                return _BoardIndex;
            }
            set
            {
                _BoardIndex = value;
                bUpdate = true;
            }
        }

        public bool Update
        {
            get
            {
                return bUpdate;
            }
        }

        /// <summary>
        /// Writes BoardIndex, SynchOffset and the "Set" marker only when a setter has run since the
        /// last save, and returns true whether or not it wrote anything.
        /// </summary>
        public bool Save()
        {
            if (bUpdate)
            {
                //add to the registry.
                HTTPRegistry.SetRegEnt("BoardIndex", Convert.ToInt32(_BoardIndex), strDataKey);
                HTTPRegistry.SetRegEnt("SynchOffset", Convert.ToInt32(_SynchOffset), strDataKey);
                // The marker that RegInUse reads back, so other code can tell these saved values
                // were written.
                HTTPRegistry.SetRegEnt("Set", 1, strDataKey);
                //only do it once.
                bUpdate = false;
            }
            return true;
        }

        public bool KillQuietlyOnSessEnd
        {
            get
            {
                return bKillQuietlyOnSessEnd;
            }
            set
            {
                bKillQuietlyOnSessEnd = value;
            }
        }

        public bool hasAutoJoin
        {
            get
            {
                // Needs the "a" flag and a non-empty class ID, plus either credentials or an
                // attach GUID. Because HasLogin is false whenever an attach GUID exists, at most
                // one branch can be true; for example, "/c <guid>/a/r <guid>" passes through the
                // second branch.
                return (bHasAutoJoin && !(gClassID.Equals(Guid.Empty))) && HasLogin
                    || (bHasAutoJoin && !(gClassID.Equals(Guid.Empty))) && HasAttachWithGuid;
            }
        }

        public bool hasAutoStart
        {
            get
            {
                // Uses the same rule as hasAutoJoin, but keyed on bHasAutoStart instead of
                // bHasAutoJoin.
                return (bHasAutoStart && !(gClassID.Equals(Guid.Empty))) && HasLogin
                    || (bHasAutoStart && !(gClassID.Equals(Guid.Empty))) && HasAttachWithGuid;
            }
        }

        public bool hasFile
        {
            get
            {
                return bHasFile;
            }
        }

        public bool TerminateSessionOnClose
        {
            get
            {
                return bTerminateSessionOnClose;
            }
            set
            {
                bTerminateSessionOnClose = value;
            }
        }

        public bool HasLogin
        {
            get
            {
                // Credentials count only when both user ID and password are non-empty and no
                // attach GUID was given, so an attach GUID always takes precedence over a login.
                return (strUserID.Equals(string.Empty) == false && strPassword.Equals(string.Empty) == false)
                        && (HasAttachWithGuid == false);
            }
        }

        public bool RequiresLogin
        {
            get
            {
                return bRequiresSignOn;
            }
        }

        public bool HasAttachWithGuid
        {
            get
            {
                return gSignOnGuid.Equals(Guid.Empty) == false;
            }
        }

        public bool FullScreen
        {
            get
            {
                return bFullScreenMode;
            }
        }

        public Guid AttachGuid
        {
            get
            {
                return gSignOnGuid;
            }
        }

        public bool StartAudio
        {
            get
            {
                return bStartAudio;
            }
        }

        /// <summary>
        /// Registry path shared by Save (the writer) and RegInUse (the reader).
        /// </summary>
        string strDataKey = "SOFTWARE\\NordeDor\\Session";
        public bool RegInUse
        {
            get
            {
                // A stored "Set" value other than 0 reads as true.
                return Convert.ToBoolean(HTTPRegistry.GetRegEntInt("Set", strDataKey));
            }
        }

        // /l tells us if we are allowed to broadcast audio ... its type is defined in /l#
        public bool AllowAudio
        {
            get
            {
                return bAllowAudio;
            }
        }

        // /b tells us if we are the master instructor
        public bool IsMaster
        {
            get
            {
                return bLMaster;
            }
        }

        //#2 tells us if we are opening a PowerPoint file ... if we are in fact opening it
        public bool FromPowerPoint
        {
            get
            {
                return bPPtOpen;
            }
            set
            {
                bPPtOpen = value;
            }
        }

        public bool PowerPointStartSession
        {
            get
            {
                return bPPtSession;
            }
            set
            {
                bPPtSession = value;
            }
        }

        public NoteBook TmpBook
        {
            get
            {
                return tmpBook;
            }
            set
            {
                tmpBook = value;
            }
        }

        public string TmpName
        {
            get
            {
                return tmpName;
            }
            set
            {
                tmpName = value;
            }
        }

        /// <summary>
        /// Static and public, so changing it alters how every later LoadClass(string) splits its
        /// input.
        /// </summary>
        public static String strSep = "/";

        /// <summary>
        /// Constructor with no arguments is now needed to be re-created after session passwords are entered
        /// </summary>
        public LoadClass()
        {
        }
        /// <summary>
        /// Clears only the notebook and class details that a ".dlnk" link or "c " can fill;
        /// credentials, the attach GUID, the flags, the owner and isShared are left as they were.
        /// </summary>
        public void ResetNotebookValues()
        {
            strConnectionString = string.Empty;
            gClassID = Guid.Empty;
            strClassName = string.Empty;
            strFileOpen = string.Empty;
            bRequiresSignOn = false;
            bHasFile = false;
        }

        public LoadClass(string cmdLine)
        {
            string[] cmd = new string[1];
            try
            {
                // Splitting on "/" means a line that starts with "/" yields an empty first
                // element; for example, "/c <guid>/a" gives ["", "c <guid>", "a"].
                cmd = cmdLine.Split(strSep.ToCharArray());

            }
            catch (Exception e)
            {
                Common.Log.WriteException(e);
                // A null cmdLine makes Split throw, so the exception is logged and the object is
                // left with its default values.
                return;
            }


            // An empty first segment means no file path was given, so every remaining segment is a
            // flag.
            if (cmd[0] == string.Empty)
            {//Could not find a file.  Fill out this class based off of the flags that the user passed in.
                bHasFile = false;
                #region flags
                for (int i = 1; i < cmd.Length; i++)
                {
                    // Segments longer than two characters are read as a two-character prefix plus
                    // an argument; for example, "i 3" gives s = "i " and sArg = "3". Segments of
                    // one or two characters fall through to the single-letter branch.
                    if (cmd[i].Length > 2)
                    {//may have an argument.
                        string sArg = cmd[i].Substring(2, cmd[i].Length - 2).Trim();
                        String s = cmd[i].Substring(0, 2).ToLower();
                        // A segment whose text after the prefix is only spaces, such as "c   ", is
                        // skipped entirely with no error.
                        if (sArg != string.Empty)
                        {//have an argument.

                            #region have an argument
                            // ToLower makes the prefix case-insensitive, so "C " matches. Because
                            // s is always two characters, the EndsWith tests below act the same as
                            // Equals.
                            if (s.Equals("c ")) //classID
                            {
                                if (Common.Validate.isGuid(sArg))
                                {
                                    gClassID = new Guid(sArg);
                                }
                                else
                                {
                                    isError = true;
                                    errorMsg = "Class ID must be a valid Guid.";
                                    // Parsing stops at the first bad value, so segments after it
                                    // are never read, while fields set by earlier segments keep
                                    // their values.
                                    return;
                                }
                            }
                            else if (s.EndsWith("r "))//attach guid
                            {
                                if (Common.Validate.isGuid(sArg))
                                {
                                    gSignOnGuid = new Guid(sArg);
                                }
                                else
                                {
                                    isError = true;
                                    errorMsg = "Class ID must be a valid Guid.";
                                    return;
                                }
                            }
                            else if (s.Equals("s "))//synch
                            {//synch processing
                                try
                                {
                                    // Goes through the property so bUpdate is raised.
                                    // Convert.ToInt32 throws for "abc" and for values outside the
                                    // Int32 range such as "99999999999", and both cases land in
                                    // the catch.
                                    SynchOffset = Convert.ToInt32(sArg);
                                }
                                catch
                                {
                                    isError = true;
                                    errorMsg = "Scroll Offset must be an integer.";
                                    return;
                                }
                            }
                            else if (s.Equals("i ")) //board index
                            {//board index processing
                                // isNumeric is checked first, but Convert.ToInt32 can still throw
                                // for a numeric string outside the Int32 range. That case is
                                // caught and reported like a non-numeric value.
                                if (Common.Validate.isNumeric(sArg))
                                {
                                    try
                                    {
                                        BoardIndex = Convert.ToInt32(sArg);
                                    }
                                    catch
                                    {
                                        isError = true;
                                        errorMsg = "Board index must be an integer.";
                                        return;
                                    }
                                }
                                else
                                {
                                    isError = true;
                                    errorMsg = "Board index must be an integer.";
                                    return;
                                }
                            }
                            else if (s.EndsWith("l ")) //media type
                            {
                                try
                                {
                                    // Audio is allowed before the number is parsed, so "l x" still
                                    // sets bAllowAudio while nMediaType stays at its previous
                                    // value.
                                    bAllowAudio = true;
                                    nMediaType = Convert.ToInt32(sArg);
                                }
                                catch
                                { //Do Nothing...continue running app.
                                }
                            }
                            #endregion
                        }
                    }
                    else if (!string.IsNullOrEmpty(cmd[i]))
                    {//only have the flag no argument
                        #region flag no argument
                        // Only the first character counts, so a two-character segment such as "kx"
                        // acts as "k"; longer words like "full" go to the argument branch instead.
                        String s = cmd[i].Substring(0, 1).ToLower();
                        if (s.Equals("k"))//kill session on quietly end
                        {
                            this.KillQuietlyOnSessEnd = true;
                        }
                        else if (s.Equals("t"))//terminate session on close.
                        {
                            this.TerminateSessionOnClose = true;
                        }
                        else if (s.EndsWith("a"))//autojoin
                        {
                            bHasAutoJoin = true;
                        }
                        else if (s.EndsWith("f"))//fullscreen
                        {
                            bFullScreenMode = true;
                        }
                        else if (s.EndsWith("u"))//audio capture
                        {
                            bAudioCapture = true;
                        }
                        else if (s.Equals("b"))//is master
                        {
                            bLMaster = true;
                        }
                        else if (s.Equals("m"))
                        {
                            bStartAudio = true;
                        }

                        #endregion
                    }
                    else
                    {
                        // Reached for empty segments; for example, "/a/" splits into ["", "a",
                        // ""], so the last element sets isError with no message.
                        isError = true;
                        return;
                    }

                }
                #endregion
            }
            else if (System.IO.File.Exists(cmd[0]))
            {//found a file.  Fill out this class for that file
                // Trailing whitespace left before the next "/" is removed; for example,
                // "C:\\n.note /p" gives "C:\\n.note ".
                strFileOpen = cmd[0].TrimEnd();
                bHasFile = true;

                // The extension test is case-sensitive, so a name ending in ".DLNK" is treated as
                // a plain file.
                if (strFileOpen.EndsWith(".dlnk"))//look for the Guid.
                {
                    ServerNotebookLink st = new ServerNotebookLink();
                    string sConnStr;
                    string sClassGuid;
                    string sClassName;
                    string sNoteName;
                    string sNoteOwner;
                    bool bIsShared;

                    // When the link can't be read, the object keeps the ".dlnk" path as the file
                    // and does not require sign-on.
                    if (st.GetInfoFromLink(strFileOpen, out sConnStr, out sClassGuid, out sClassName, out sNoteName, out sNoteOwner, out bIsShared))
                    {
                        strConnectionString = sConnStr;
                        // The Guid constructor throws FormatException for a malformed string, and
                        // nothing here catches it, so it leaves the constructor.
                        gClassID = new Guid(sClassGuid);
                        strClassName = sClassName;
                        // From here on, strFileOpen holds the notebook name from the link, not the
                        // path of the link file.
                        strFileOpen = sNoteName;
                        strNotebookOwner = sNoteOwner;

                        bRequiresSignOn = true;//show the user the sign on screen with the prepopulated conn string, etc.
                        isShared = bIsShared;
                    }
                }

                if (cmd.Length > 1)
                {
                    for (int i = 1; i < cmd.Length; i++)
                    {
                        if (!string.IsNullOrEmpty(cmd[i]))
                        {
                            // In the file branch only the first letter of each segment is checked,
                            // so "ppt" counts as "p" and any argument text is ignored.
                            string s = cmd[i].Substring(0, 1).ToLower();
                            if (s.Equals("p"))// = if we are opening in Powerpoint
                            {
                                bPPtOpen = true;
                            }
                            else if (s.Equals("s"))
                            {
                                // Here "s" marks a PowerPoint session, unlike the "s "
                                // synch-offset prefix used when no file is given.
                                bPPtSession = true;
                            }
                        }
                    }
                }
            }
            else
            {
                // Reached when the first segment is non-empty but File.Exists finds no file there.
                isError = true;
                errorMsg = "File not found, or invalid path.";
                return;
            }
        }


    }
}
