/*
 * Holds a notebook as an XML-serializable list of pages together with its image, chat and audio
 * data, and moves it between a local file, the server and an image cache folder under TEMP. The
 * loading constructor reads either the server copy or a local file that may be gzip-compressed,
 * rebuilds an older root element with CheckRootNode, deserializes into a temporary NoteBook and
 * copies that object's lists into this one. Images are then written to the cache and matched
 * against the server by ProcessRetrieveImages or ProcessRetrieveImagesSpecial, optionally on the
 * thread kept in m_ImgThread. Those methods fill m_DBImageList in step with m_ImageList so that
 * UpdateImageObject can remap the image references on each page. The save paths join that thread,
 * strip clear and undo objects, rebuild m_ImageList from the pages and serialize either to a
 * string for the server or to a file, while KILL_THREAD, m_RetCode and m_ImagesRemaining are
 * shared between the caller and the image thread.
 */
namespace NordeDor.ElviLio.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.IO;
    using System.IO.Compression;
    using System.Text;
    using System.Xml;
    using System.Xml.Xsl;
    using System.Xml.XPath;
    using System.Xml.Serialization;
    using System.Threading;
    using NordeDor.Common;
    using NordeDor.ElviLio.Properties;
    using NordeDor.ElviLio.Graphics;

    [XmlRoot(ElementName = "NORDEDOR_NB50")]
    [XmlInclude(typeof(Page))]
    public class NoteBook : ControlsObject, IDisposable
    {
        #region Private Data

        /// <summary>
        /// Display name worked out by the loading constructor and Save(string): the trimmed file
        /// name, with a space and Resources.SharedNotebook appended for a shared notebook unless
        /// the name already ends with that text.
        /// </summary>
        private string m_preparedNotesFileName = string.Empty;
        /// <summary>
        /// Parallel to m_ImageList: entry i is the GUID that m_ImageList[i] should become. That is
        /// the server's GUID for an identical image, the original GUID, or Guid.Empty when the
        /// server reported the image missing. UpdateImageObject hands both lists to every page, so
        /// the two lists must keep the same order and length.
        /// </summary>
        private List<Guid> m_DBImageList = new List<Guid>();
        /// <summary>
        /// Distinct image GUIDs referenced by the pages, in page order. UpdateImageInfo rebuilds it
        /// and sets it to null when no page holds an image; it is serialized as IMGD.
        /// </summary>
        private List<Guid> m_ImageList = new List<Guid>();
        /// <summary>
        /// Image bytes in the same order as m_ImageList, serialized as IMGS. Only Save(string)
        /// fills it before serializing; the server save paths null it first so the XML they send
        /// carries IDs only.
        /// </summary>
        private List<byte[]> m_Images = new List<byte[]>();
        /// <summary>
        /// Pages in display order; public methods take 1-based page numbers and index this list at
        /// number minus one.
        /// </summary>
        private List<Page> m_NoteBook = new List<Page>();
        private Dictionary<System.Guid, byte[]> m_dictImages = new Dictionary<System.Guid, byte[]>();
        private string m_Version;
        private bool _Disposed;

        private Guid m_ClassID;
        private Guid m_AudioID;
        private bool m_NeedsConverted;
        /// <summary>
        /// Within this class only AddObject sets this, and only for an exact ClrObj.
        /// RemoveClearObjs does nothing while it is false.
        /// </summary>
        private bool m_ContainsClearObj;
        /// <summary>
        /// A constructor cannot return a code, so loading, saving and image uploads leave their
        /// outcome here for callers to read through RetCode.
        /// </summary>
        private int m_RetCode;
        /// <summary>
        /// Raised when an image could not be checked or uploaded during image processing; Save()
        /// tests it to decide whether to call StoreImagesToDB before sending the notebook.
        /// </summary>
        private bool m_CheckDataBaseForImages;
        /// <summary>
        /// Number of images not yet processed by the image methods; HasAllImages is true at zero,
        /// which is also the starting value.
        /// </summary>
        private int m_ImagesRemaining;
        /// <summary>
        /// Cache folder built from the TEMP variable; files in it are named by the image GUID
        /// string with no extension, and the trailing backslash lets a name be appended directly.
        /// </summary>
        private string m_ImgLocation = string.Concat(Environment.GetEnvironmentVariable("TEMP"), "\\NordeDor\\img30\\");
        private string m_LogLocation = string.Concat(Environment.GetEnvironmentVariable("TEMP"), "\\NordeDor\\logs\\");
        /// <summary>
        /// Stop flag read by the image loops between images. Dispose and StoreImagesToDB(bool) set
        /// it before joining the thread, and nothing in this class sets it back to false.
        /// </summary>
        private bool KILL_THREAD = false;
        /// <summary>
        /// Code of the last server call made while processing images, kept apart from m_RetCode
        /// because it is written on the image thread.
        /// </summary>
        private int m_ImageRetCode;
        /// <summary>
        /// Background image thread, or null when none was started or after JoinImageThread has
        /// waited for it.
        /// </summary>
        private Thread m_ImgThread;
        /// <summary>
        /// Chat messages kept with the notebook and serialized under CHATS as MSG elements.
        /// </summary>
        private List<NordeDor.ElviLio.Commands.Chat> m_ChatMessages = new List<NordeDor.ElviLio.Commands.Chat>();

        // this holds whether the notebook is local or loaded from the server.
        private bool m_IsShared;

        #endregion

        #region Public Data
        /// <summary>
        /// For a local file this is the bare name without folder or extension (see TrimFileName);
        /// for a server notebook it is the name passed to the loading constructor.
        /// </summary>
        [XmlIgnore]
        public string fileName;
        /// <summary>
        /// Set by the page-editing methods and cleared after a successful load or save.
        /// </summary>
        [XmlIgnore]
        public bool isModified;
        /// <summary>
        /// Set only after a successful save; never cleared here.
        /// </summary>
        [XmlIgnore]
        public bool hasBeenSaved;
        #endregion

        #region Support Classes
        /// <summary>
        /// Registered with the server only for the duration of the SaveNoteBook call in Save().
        /// </summary>
        [XmlIgnore]
        public NBSaveEventSink myEventSink = new NBSaveEventSink();
        #endregion

        #region Properties
        /// <summary>
        /// Not serialized; the loading constructor and Save(string) recompute it, so a value set
        /// here lasts only until the next of those runs.
        /// </summary>
        [XmlIgnore]
        public string PreparedNotesFileName
        {
            get
            {
                return this.m_preparedNotesFileName;
            }
            set
            {
                this.m_preparedNotesFileName = value;
            }
        }
        /// <summary>
        /// Only the server branch of the loading constructor sets this, so a notebook opened from a
        /// local file reports false whatever isShared was passed.
        /// </summary>
        [XmlIgnore]
        public bool IsShared
        {
            get
            {
                return this.m_IsShared;
            }
        }

        /// <summary>
        /// True when an audio GUID other than Guid.Empty is attached.
        /// </summary>
        [XmlIgnore]
        public bool HasAudio
        {
            get
            {
                return !this.m_AudioID.Equals(Guid.Empty);
            }
        }

        /// <summary>
        /// A new notebook starts at zero remaining and so reports true before any retrieval has
        /// run.
        /// </summary>
        [XmlIgnore]
        public bool HasAllImages
        {
            get
            {
                return this.m_ImagesRemaining == 0;
            }
        }

        /// <summary>
        /// Save() uploads images first when this is true; the upload clears it at its end.
        /// </summary>
        [XmlIgnore]
        public bool CheckDataBaseForImages
        {
            get
            {
                return this.m_CheckDataBaseForImages;
            }
            set
            {
                this.m_CheckDataBaseForImages = value;
            }
        }

        [XmlIgnore]
        public bool GettingImages
        {
            get
            {
                // A thread blocked in a network call or a message box reports WaitSleepJoin rather
                // than Running, so liveness is checked instead of the Running state.
                return (this.m_ImgThread != null && this.m_ImgThread.IsAlive);
            }
        }

        /// <summary>
        /// Reflects only what AddObject has recorded; pages loaded from XML do not set it.
        /// </summary>
        [XmlIgnore]
        public bool ContainsClearObj
        {
            get
            {
                return this.m_ContainsClearObj;
            }
        }

        /// <summary>
        /// Having no setter, this property is not written by XmlSerializer even though it is not
        /// marked XmlIgnore.
        /// </summary>
        public int RetCode
        {
            get
            {
                return this.m_RetCode;
            }
        }

        /// <summary>
        /// Read-only for the same reason as RetCode; holds the last image call's result from the
        /// image thread.
        /// </summary>
        public int ImageRetCode
        {
            get
            {
                return this.m_ImageRetCode;
            }
        }

        /// <summary>
        /// Class the notebook belongs to; sent with every server load and save.
        /// </summary>
        [XmlIgnore]
        public Guid ClassID
        {
            get
            {
                return this.m_ClassID;
            }
            set
            {
                this.m_ClassID = value;
            }
        }

        /// <summary>
        /// Not serialized directly; the AID attribute carries it.
        /// </summary>
        [XmlIgnore]
        public Guid AudioID
        {
            get
            {
                return m_AudioID;
            }
            set
            {
                m_AudioID = value;
            }
        }

        /// <summary>
        /// Serialized form of AudioID. Guid.Empty gives null, so XmlSerializer omits the attribute.
        /// On load the setter parses with new Guid, which throws on a malformed value.
        /// </summary>
        [XmlAttribute(AttributeName="AID")]
        public string AID
        {
            get
            {
                if (m_AudioID != Guid.Empty)
                {
                    return m_AudioID.ToString();
                }
                return null;
            }
            set
            {
                m_AudioID = new Guid(value);
            }
        }

        /// <summary>
        /// Serialized as DATA with one PAGE element per page; the setter swaps the whole list
        /// reference.
        /// </summary>
        [XmlArray(ElementName = "DATA")]
        [XmlArrayItem(typeof(Page), ElementName = "PAGE")]
        public List<Page> NBData
        {
            get
            {
                return this.m_NoteBook;
            }
            set
            {
                this.m_NoteBook = value;
            }
        }

        /// <summary>
        /// Serialized as IMGS, each array written by XmlSerializer as base64 text in an IMG
        /// element; index i pairs with ImageList[i].
        /// </summary>
        [XmlArray(ElementName = "IMGS")]
        [XmlArrayItem(typeof(Byte[]), ElementName = "IMG")]
        public List<Byte[]> Images
        {
            get
            {
                return this.m_Images;
            }
            set
            {
                this.m_Images = value;
            }
        }

        /// <summary>
        /// Serialized as IMGD with one ID element per GUID, in the same order as Images.
        /// </summary>
        [XmlArray(ElementName = "IMGD")]
        [XmlArrayItem(typeof(System.Guid), ElementName = "ID")]
        public List<System.Guid> ImageList
        {
            get
            {
                return this.m_ImageList;
            }
            set
            {
                this.m_ImageList = value;
            }
        }

        /// <summary>
        /// Serialized as CHATS with one MSG element per message.
        /// </summary>
        [XmlArray(ElementName = "CHATS")]
        [XmlArrayItem(typeof(NordeDor.ElviLio.Commands.Chat), ElementName = "MSG")]
        public List<NordeDor.ElviLio.Commands.Chat> ChatMessages
        {
            get
            {
                return this.m_ChatMessages;
            }
            set
            {
                this.m_ChatMessages = value;
            }
        }

        /// <summary>
        /// True when at least one chat message is stored.
        /// </summary>
        public bool HasChatMessages
        {
            get
            {
                return !(this.m_ChatMessages.Count == 0);
            }
        }

        [XmlAttribute(AttributeName="VRSN")]
        public string Version 
        {
            get
            {
                if (m_Version == null)
                {
                    return "5.2.0.0";
                }
                return m_Version;
            }
            set
            {
                m_Version = value;
            }
        }

        /// <summary>
        /// Read by the loading constructor after deserializing; when true, ConvertMe rewrites the
        /// pages for the running program.
        /// </summary>
        [XmlIgnore]
        public bool NeedsConverted
        {
            get
            {
                return m_NeedsConverted;
            }
            set
            {
                m_NeedsConverted = value;
            }
        }

        /// <summary>
        /// Returns true if this is the "startup" Notebook.  This notebook will only consist of one page
        /// that is empty.  This is used if there are problems downloding a notebook.
        /// </summary>
        [XmlIgnore]
        public bool isVirginNotebook
        {
            // Needs exactly one page that reports IsEmpty; a notebook with no pages gives false.
            get
            {
                return (NBData.Count == 1 && NBData[0].IsEmpty);
            }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Parameterless constructor needed for XML deserialization; it only sets MyType and leaves
        /// every list at its empty starting value.
        /// </summary>
        public NoteBook()
        {
            this.MyType = NordeDorType.NoteBook;
        }

        /// <summary>
        /// Creates an empty notebook with no pages and no file name, for the given version and
        /// class.
        /// </summary>
        public NoteBook(string version, Guid classID)
        {
            this.MyType = NordeDorType.NoteBook;
            isModified = false;
            fileName = null;
            m_Version = version;
            m_ClassID = classID;
        }

        /// <summary>
        /// Loads a notebook into this object and reports the outcome through RetCode instead of
        /// throwing. The server path receives XML text from GetNoteBook; the local path opens the
        /// file through DecompressFile and looks at its first 200 characters to find the root tag.
        /// Either way the XML is deserialized into a temporary NoteBook whose lists are copied
        /// here. After that, images are cached or fetched, ConvertMe runs when needed, names are
        /// set, and the temporary object is disposed.
        /// </summary>
        public NoteBook(bool isLocal, bool DoNotThread, string fileName, string version, Guid classID, bool isShared)
        {
            string noteBookImage = null;
            this.m_RetCode = 0;
            this.MyType = NordeDorType.NoteBook;
            this.m_ClassID = classID;
            String tmpNB_Image = null;
            NoteBook tmpNB = null;
            try
            {
                if (!isLocal)
                {
                    // GetNoteBook fills tmpNB_Image with the notebook XML; a nonzero code means
                    // nothing usable came back.
                    this.m_RetCode = ServerConnection.srv.GetNoteBook(ServerConnection.NodeID, this.m_ClassID, fileName, isShared, ref noteBookImage, ref tmpNB_Image);
                    if (this.m_RetCode == 0)
                    {
                        // CheckRootNode rewrites the old root to NORDEDOR_NB50, so the check below
                        // then accepts it.
                        if (tmpNB_Image.Contains("<NORDEDOR_NOTEBOOK")) // old notebook
                        {
                            // XML must be converted to new file format before being deserialized.
                            XmlDocument tmpDoc = new XmlDocument();
                            // LoadXml throws on malformed XML, and the catch below turns that into
                            // DK_ERR_INCOMPATIBLE.
                            tmpDoc.LoadXml(tmpNB_Image);
                            CheckRootNode(ref tmpDoc, ref tmpNB_Image, version);
                        }
                        if (tmpNB_Image.Contains("<NORDEDOR_NB50")) // new notebook
                        {
                            // The XML text is deserialized straight from the string, as the
                            // NoteBook type.
                            NordeDorLoadArgs ldArgs = new NordeDorLoadArgs();
                            ldArgs.Type = NordeDorArgType.LoadString;
                            ldArgs.Data = tmpNB_Image;
                            ldArgs.theType = typeof(NoteBook);
                            tmpNB = (NoteBook)NordeDorObject.Load(ldArgs);
                            // The deserializer's code replaces the server's zero, so a parse
                            // failure shows in RetCode.
                            this.m_RetCode = ldArgs.retCode;
                        }
                        else
                        {
                            // tmpNB stays null here, so the check after the try logs again and
                            // keeps DK_ERR_INCOMPATIBLE.
                            Log.WriteError("Notebook does not contain <NORDEDOR_NB50");
                            this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                        }
                        // Set whether or not deserialization worked; it decides the shared suffix
                        // on PreparedNotesFileName.
                        m_IsShared = isShared;
                    }
                    else
                    {
                        // Returns at once, skipping the final checks, so m_RetCode keeps the
                        // server's own error code.
                        Log.WriteError("Error Downloading Notebook From Server");
                        return;
                    }
                }
                else // local open - start
                {
                    // DecompressFile returns a GZipStream, the plain FileStream, or null with
                    // m_RetCode already set. On null the try body does nothing more, tmpNB stays
                    // null, and the final else sets DK_ERR_INCOMPATIBLE.
                    Stream tmpStrm = DecompressFile(fileName);
                    if (tmpStrm != null)
                    {
                        FileStream fs = null;
                        StreamReader sr = new StreamReader(tmpStrm);
                        // Reads up to 200 decoded characters, enough to hold the root tag; a
                        // shorter file leaves the rest of the array as '\0', which does not affect
                        // the Contains tests.
                        Char[] tmpCharArray = new Char[200];
                        sr.ReadBlock(tmpCharArray, 0, 200);
                        String firstTag = new string(tmpCharArray);
                        // A GZipStream cannot be rewound, so after the sniff the stream and its
                        // file are closed and the file is decompressed again from the start, while
                        // a plain file stream is simply rewound.
                        if (tmpStrm.GetType() == typeof(GZipStream)) // compressed file
                        {
                            // The base stream is captured before closing because DecompressFile
                            // opens the GZipStream with leaveOpen set, so closing it does not
                            // close the file.
                            Stream sniffBase = ((GZipStream)tmpStrm).BaseStream;
                            tmpStrm.Close();
                            sniffBase.Close();
                            tmpStrm = DecompressFile(fileName);
                            // The file stream is kept so it can be closed explicitly after
                            // reading, since the GZipStream leaves it open.
                            fs = (FileStream)((GZipStream)tmpStrm).BaseStream;
                        }
                        else // uncompressed DYK file
                        {
                            // Rewinding only the stream is enough because a new reader is built
                            // next.
                            tmpStrm.Position = 0;
                        }
                        // A fresh reader is made so that characters the first reader buffered
                        // during the sniff are not lost. The first reader is dropped, not closed,
                        // since closing it would close the stream it wraps.
                        sr = new StreamReader(tmpStrm);
                        // "<NORDEDOR_NOTE" below matches the old NORDEDOR_NOTEBOOK root as a
                        // prefix.
                        if (firstTag.Contains("<NORDEDOR_NB50")) // current file type
                        {
                            // Current-format files are deserialized straight from the reader
                            // without reading them into a string first.
                            NordeDorLoadArgs ldArgs = new NordeDorLoadArgs();
                            ldArgs.Type = NordeDorArgType.LoadStream;
                            ldArgs.DataStream = sr;
                            ldArgs.theType = typeof(NoteBook);
                            tmpNB = (NoteBook)NordeDorObject.Load(ldArgs);
                            this.m_RetCode = ldArgs.retCode;
                            // Needed only for the compressed case, where the GZipStream leaves the
                            // file open.
                            if (fs != null)
                            {
                                fs.Close();
                            }
                            tmpStrm.Close();
                        }
                        else if (firstTag.Contains("<NORDEDOR_NOTE")) // legacy DYN file
                        {
                            // Legacy files are read into memory whole, because the root element
                            // must be rebuilt before deserialization.
                            StringBuilder tmpString = new StringBuilder();
                            tmpString.Append(sr.ReadToEnd());
                            tmpStrm.Close();
                            sr.Close();
                            if (fs != null)
                            {
                                fs.Close();
                            }
                            string tmpFile = tmpString.ToString();
                            // An empty decoded text cannot be converted; tmpNB stays null and the
                            // final else also logs it.
                            if (tmpFile.Equals(String.Empty))
                            {
                                this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                            }
                            else
                            {
                                XmlDocument tmpDoc = new XmlDocument();
                                // XML must be converted to new file format before being deserialized.
                                tmpDoc.LoadXml(tmpFile);
                                // CheckRootNode moves the old root's children under NORDEDOR_NB50
                                // and sets m_NeedsConverted, so ConvertMe runs after the copy.
                                CheckRootNode(ref tmpDoc, ref tmpFile, version);
                                NordeDorLoadArgs ldArgs = new NordeDorLoadArgs();
                                ldArgs.Type = NordeDorArgType.LoadString;
                                ldArgs.Data = tmpFile;
                                ldArgs.theType = typeof(NoteBook);
                                tmpNB = (NoteBook)NordeDorObject.Load(ldArgs);
                                this.m_RetCode = ldArgs.retCode;
                            }
                        }
                        else
                        {
                            // Neither root tag appeared in the first 200 characters.
                            this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                            Log.WriteError("Notebook does not contain <NORDEDOR_NB50 or <NORDEDOR_NOTE");
                            tmpStrm.Close();
                            if (fs != null)
                            {
                                fs.Close();
                            }
                        }
                    }
                } //  local open - end
            }
            catch (Exception ex)
            {
                // Any failure while reading or parsing ends the constructor here, before anything
                // is copied, so this object keeps its empty lists.
                Log.WriteException(ex);
                // The match is on exception text, and ex.ToString() includes inner exceptions, so
                // an OutOfMemoryException wrapped by the deserializer also gives DK_ERR_ALLOC.
                if (ex.ToString().Contains("Exception of type 'System.OutOfMemoryException' was thrown."))
                {
                    this.m_RetCode = Errors.DK_ERR_ALLOC;
                }
                else
                {
                    this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                }
                return;
            }

            // The copy happens only when deserialization produced an object and no step reported
            // an error.
            if (tmpNB != null && this.m_RetCode == 0)
            {
                if (tmpNB.Version != null)
                {
                    System.Version oldVersion = new System.Version(tmpNB.Version);
                    if (oldVersion < new System.Version("5.2.0.0"))
                    {
                        NeedsConverted = true;
                    }
                }

                if (tmpNB.m_NoteBook != null)
                {
                    // now get the rest of the notebook object
                    m_NoteBook = new List<Page>(tmpNB.m_NoteBook);
                    // Null or empty lists from the file leave this object's empty starting lists
                    // in place.
                    if (tmpNB.m_ImageList != null && tmpNB.m_ImageList.Count != 0)
                    {
                        m_ImageList = new List<System.Guid>(tmpNB.m_ImageList);
                    }
                    if (tmpNB.m_Images != null && tmpNB.m_Images.Count != 0)
                    {
                        m_Images = new List<byte[]>(tmpNB.m_Images);
                    }
                    if (tmpNB.m_ChatMessages != null && tmpNB.m_ChatMessages.Count != 0)
                    {
                        m_ChatMessages = new List<NordeDor.ElviLio.Commands.Chat>(tmpNB.m_ChatMessages);
                    }
                }

                // Online, images are written to the cache and checked against or fetched from the
                // server, possibly on a thread; offline, the embedded bytes are only written to
                // the cache.
                if (ServerConnection.Online)
                {
                    RetrieveImages(isLocal, DoNotThread);                    
                }
                else
                {
                    LoadImagesIntoCache();
                }

                // now convert if necessary
                if (NeedsConverted)
                {
                    try
                    {
                        ConvertMe(); // modify anything that needs to be modified in the notebook to make the program work correctly.
                        NeedsConverted = false;
                    }
                    catch (Exception ex)
                    {
                        // A conversion failure keeps the loaded content but reports
                        // DK_ERR_INCOMPATIBLE.
                        Log.WriteException(ex, Errors.DK_ERR_INCOMPATIBLE);
                        this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                    }                    
                }
                isModified = false;
                // A local path is reduced to its bare name by TrimFileName; a server name is kept
                // as given.
                this.fileName = (isLocal) ? TrimFileName(fileName) : fileName;

                // A shared notebook's display name already ending in the Resources.SharedNotebook
                // text, ignoring case, is kept as is; otherwise a space and that text are
                // appended.
                if (IsShared)
                {
                    if (this.fileName.Trim().EndsWith(Resources.SharedNotebook, System.StringComparison.OrdinalIgnoreCase))
                    {
                        this.PreparedNotesFileName = this.fileName;
                    }
                    else
                    {
                        this.PreparedNotesFileName = this.fileName + " " + Resources.SharedNotebook;
                    }
                }
                else
                {
                    this.PreparedNotesFileName = this.fileName;
                }                
                // Replaced only after the version test, so the next save stamps the running
                // program's version.
                m_Version = version;
                // Copied before the temporary is disposed; AID parsed it during deserialization.
                AudioID = tmpNB.AudioID;
                // Disposing the temporary sets its stop flag and clears its lists; it never
                // started an image thread, so the join does nothing.
                tmpNB.Dispose();
            }
            else
            {
                // Reached on a null result, a nonzero code or a parse failure, and it reports all
                // of them as DK_ERR_INCOMPATIBLE.
                Log.WriteError("Notebook was null or returned incompatible");
                this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
            }
        }
        /// <summary>
        /// Opens the file and tests for gzip by decompressing up to 100 bytes. On success it
        /// returns a new GZipStream over the rewound file; when the test throws
        /// InvalidDataException or IOException it returns the rewound FileStream; otherwise it
        /// returns null with m_RetCode set. The returned stream holds the open file, and the caller
        /// must close it.
        /// </summary>
        public Stream DecompressFile(string pFilePath)
        {
            FileStream fs = null;
            GZipStream gzipStream = null;
            try
            {
                fs = new FileStream(pFilePath, FileMode.Open, FileAccess.Read);
                // A zero-length file gives DK_ERR_NBFILE_EMPTY rather than being treated as
                // uncompressed.
                if (fs.Length == 0)
                {
                    this.m_RetCode = Errors.DK_ERR_NBFILE_EMPTY;
                    fs.Close();
                    return null;
                }
                byte[] gzipStreamTest = new byte[100];
                // The test stream is dropped without being closed, because closing it would also
                // close fs, which it does not leave open.
                gzipStream = new GZipStream(fs, CompressionMode.Decompress);
                try
                {
                    gzipStream.Read(gzipStreamTest, 0, gzipStreamTest.Length);
                    fs.Position = 0;
                    // leaveOpen is true, so closing this stream leaves the file open; the loading
                    // constructor closes the base stream itself.
                    gzipStream = new GZipStream(fs, CompressionMode.Decompress, true);
                    return gzipStream;
                }
                catch (Exception ex) when (ex is InvalidDataException || ex is IOException) //  File isn't compressed (Mono reports IOException)
                {
                    Log.WriteException(ex);
                    // The failed test has moved the position, so the file is rewound before it is
                    // read as plain XML.
                    fs.Position = 0;
                    return fs;
                }
                catch (Exception ex) // Something else went wrong
                {
                    Log.WriteException(ex);
                    // Out-of-memory failures are told apart by message text, as in the loading
                    // constructor.
                    if (ex.ToString().Contains("Exception of type 'System.OutOfMemoryException' was thrown."))
                    {
                        this.m_RetCode = Errors.DK_ERR_ALLOC;
                    }
                    else
                    {
                        this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures opening the file, such as a missing path, end here and yield null.
                Log.WriteException(ex);
                this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
            }
            return null;
        }
        #endregion

        #region General Methods

        /// <summary>
        /// Dispose() does not suppress finalization, so the finalizer also runs after an explicit
        /// Dispose; the _Disposed flag keeps the lists from being cleared twice.
        /// </summary>
        ~NoteBook()
        {
            this.Dispose(false);
        }

        #region IDisposable Members

        /// <summary>
        /// Closes the NoteBook
        /// </summary>       
        public void Dispose()
        {
            // Stops and waits for the image thread, then clears the notebook's lists.
            this.Dispose(true);
        }

        /// <summary>
        ///  Closes the NoteBook
        /// </summary>
        public void Close()
        {
            // Same as Dispose; the notebook is emptied and cannot be used afterwards.
            this.Dispose();
        }

        /// <summary>
        /// Disposes of the memory used by the notebook
        /// </summary>
        /// <param name="disposing">True when called from Dispose</param>
        private void Dispose(bool disposing)
        {
            // Set before the join so the image loop exits at its next check. A thread waiting on a
            // retry dialog still blocks the join until the user answers.
            KILL_THREAD = true;
            JoinImageThread();
            // The clearing runs under the object's lock, after the join, so it cannot overlap the
            // image thread's list updates.
            lock(this)
            {
                // A second call still sets the stop flag and joins, but skips the clearing.
                if (!this._Disposed)
                {
                    if (this.m_DBImageList != null)
                    {
                        this.m_DBImageList.Clear();
                    }
                    if (this.m_ImageList != null)
                    {
                        this.m_ImageList.Clear();
                    }
                    if (this.m_Images != null)
                    {
                        this.m_Images.Clear();
                    }
                    if (this.m_NoteBook != null)
                    {
                        this.m_NoteBook.Clear();
                    }
                    if (this.m_ChatMessages != null)
                    {
                        this.m_ChatMessages.Clear();
                    }
                }
                this._Disposed = true;
            }
        }
        #endregion

        /// <summary>
        /// This function sorts the current images in the notebook and stores them in the database
        /// </summary>        
        /// <returns></returns>
        public int StoreImagesToDB()
        {
            // Rebuilds m_ImageList from the pages and takes a copy; with no images the copy is
            // null and the upload is skipped.
            List<Guid> list = this.UpdateImageInfo();
            // Embedded bytes are dropped, and the upload reads each image from the cache through
            // RetrieveImage instead.
            this.m_Images = null;
            return this.StoreImagesToDB(list);
        }

        /// <summary>
        /// Wraps StoreImagesToDB() in the void signature that ThreadStart requires, discarding the
        /// code, which stays readable through RetCode.
        /// </summary>
        private void StoreImageToDB_WithoutReturn()
        {
            this.StoreImagesToDB();
        }

        public int StoreImagesToDB(bool DoNotThread)
        {
            int retCode = Errors.DK_ERR_NONE;
            // Synchronous mode returns the real upload code; threaded mode returns DK_ERR_NONE at
            // once and the outcome appears later in RetCode.
            if (DoNotThread)
            {
               retCode = this.StoreImagesToDB();
            }
            else
            {
                // A running image thread is stopped first so that two threads never rebuild the
                // same image lists at once.
                if (m_ImgThread != null)
                {
                    Log.WriteFormatted("StoreImagesToDB", "Image thread already exists, waiting to end");
                    KILL_THREAD = true;
                    JoinImageThread();
                    Log.WriteFormatted("StoreImagesToDB", "Image thread has ended, ready to start image thread");
                }
                m_ImgThread = new Thread(new ThreadStart(this.StoreImageToDB_WithoutReturn));
                m_ImgThread.Name = "ImageProcessingThread";
                m_ImgThread.Start();
            }            
            return retCode;
        }

        /// <summary>
        /// This function saves the images in the notebook in the database
        /// </summary>        
        /// <returns></returns>
        private int StoreImagesToDB(List<Guid> imgList)
        {
            if (imgList != null)
            {
                // The capacity is only a size hint; entries are added one per image below.
                this.m_DBImageList = new List<Guid>(imgList.Count);
                int i;
                Boolean fileExists;
                Byte[] imgData;
                Boolean imageExists;
                int imgWidth;
                int imgHeight;
                int imgBitDepth;
                int imgByteNum;
                Guid newGuid = Guid.Empty;
                try
                {
                    for (i = 0; i < imgList.Count; i++)
                    {
                        fileExists = true;
                        // Looks up the image by its own GUID; fileExists starts true, so it stays
                        // true if the call does not change it.
                        this.m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgList[i], ref fileExists);
                        if (this.m_RetCode != Errors.DK_ERR_NONE)
                        {
                            // An early return skips the page remap, but the finally below still
                            // pads m_DBImageList.
                            return this.m_RetCode;
                        }
                        if (fileExists != true)
                        {
                            imgData = null;
                            // Missing cache data is handled in the else below: the original GUID
                            // is kept and the upload is skipped.
                            if (this.RetrieveImage(imgList[i].ToString(), ref imgData))
                            {
                                imageExists = true;
                                imgWidth = 0;
                                imgHeight = 0;
                                imgBitDepth = 0;
                                imgByteNum = 0;
                                newGuid = Guid.Empty;
                                // Reads the width, height, bit depth and byte count from the image
                                // data; these four values serve as the match key on the server.
                                NordeDor.ElviLio.Graphics.Image.GetImageProperties(imgData, ref imgWidth, ref imgHeight, ref imgBitDepth, ref imgByteNum);
                                // This overload searches by those properties and returns the
                                // match's GUID in newGuid.
                                this.m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgWidth, imgHeight, imgBitDepth, imgByteNum, ref newGuid, ref imageExists);
                                if (this.m_RetCode != Errors.DK_ERR_NONE)
                                {
                                    return this.m_RetCode;
                                }
                                else if (imageExists == true)
                                {
                                    // other code relies upon imgList and DBImageList staying in same order so adding the duplicate to each array keeps them in the same order.
                                    this.m_DBImageList.Add(newGuid);
                                    // Copying the cache file under the server's GUID lets the
                                    // remapped page reference find its bytes locally.
                                    if (!File.Exists(this.m_ImgLocation + newGuid.ToString()))
                                    {
                                        File.Copy(this.m_ImgLocation + imgList[i].ToString(), this.m_ImgLocation + newGuid.ToString());
                                    }

                                }
                                else
                                {
                                    // No match exists, so the image keeps its own GUID and is
                                    // uploaded under it.
                                    this.m_DBImageList.Add(imgList[i]);
                                    if (imgData != null)
                                    {
                                        this.m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imgData, imgWidth, imgHeight, imgBitDepth, imgList[i]);
                                        if (this.m_RetCode != Errors.DK_ERR_NONE)
                                        {
                                            // A key violation means the image was stored between
                                            // the check and the save, so the lookup is repeated.
                                            if (this.m_RetCode == Errors.DK_ERR_PRIMARY_KEY) // Primary Key Violation
                                            {
                                                // A missing server connection gives DK_ERR_BADCLASS
                                                // and goes to the logging branch.
                                                this.m_RetCode = (ServerConnection.srv != null) ? ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgWidth, imgHeight, imgBitDepth, imgByteNum, ref newGuid, ref imageExists) : Errors.DK_ERR_BADCLASS;
                                                if (this.m_RetCode == Errors.DK_ERR_NONE)
                                                {
                                                    // Here m_ImageList holds the same GUIDs in the same
                                                    // order as imgList, since both callers pass the copy
                                                    // that UpdateImageInfo returned. A different match
                                                    // is cached under its GUID and replaces the entry
                                                    // added above.
                                                    if (newGuid != this.m_ImageList[i])
                                                    {
                                                        this.StoreImage(newGuid.ToString(), ref imgData);
                                                        this.m_DBImageList[this.m_DBImageList.Count - 1] = newGuid;
                                                        // Progress for HasAllImages: after item i, the count
                                                        // of images still to go.
                                                        this.m_ImagesRemaining = this.m_ImageList.Count - (i + 1);
                                                        continue;
                                                    }
                                                }
                                                else
                                                {
                                                    // The entry already added keeps the original GUID
                                                    // and processing goes on to the next image.
                                                    Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Error saving image to the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                                    this.m_CheckDataBaseForImages = true;
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                return this.m_RetCode;
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                Log.WriteError(String.Format("StoreImagesToDB: {0} does not exist on disk at index: {1}.  Adding to list anyway.", imgList[i], i));
                                this.m_DBImageList.Add(imgList[i]);
                            }
                        }
                        else
                        {
                            this.m_DBImageList.Add(imgList[i]);
                        }
                    }
                }
                finally
                {
                    // Pads with the original GUIDs after any return or exception, so the lists are
                    // always the same length when UpdateImageObject reads them.
                    if (this.m_ImageList.Count > this.m_DBImageList.Count)
                    {
                        for (int j = this.m_DBImageList.Count; j < this.m_ImageList.Count; j++)
                        {
                            Guid blank = this.m_ImageList[j];
                            this.m_DBImageList.Add(blank);
                        }
                    }
                }
                // Remaps the pages, then rebuilds m_ImageList from the GUIDs the pages now hold.
                this.UpdateImageObject();
                imgList = UpdateImageInfo();
            }
            // Reached only when the upload ran to the end or there were no images.
            this.m_CheckDataBaseForImages = false;
            return Errors.DK_ERR_NONE;
        }

        /// <summary>
        /// This function returns all of the pages in the notebook.
        /// </summary>
        /// <returns></returns>
        public List<Page> GetPages()
        {
            // Returns the live list, so changes made by the caller affect the notebook without
            // setting isModified.
            return this.m_NoteBook;
        }

        /// <summary>
        /// This function returns the page with the specified page number.
        /// </summary>
        /// <param name="pNum">page number.</param>
        /// <returns></returns>
        public Page GetPages(int pNum)
        {
            // Out-of-range numbers are clamped: 0 gives page 1, and 9 in a five-page notebook
            // gives page 5. An empty notebook still throws, because index -1 is read.
            if (pNum < 1) { pNum = 1; }
            else if (pNum > this.m_NoteBook.Count) { pNum = this.m_NoteBook.Count; }
            return this.m_NoteBook[pNum - 1];
        }

        public int GetPages(Guid pGuid)
        {
            // Returns the 1-based position of the first page with this UniqueID, or -1 if no page
            // has it.
            for (int i = 0; i < this.m_NoteBook.Count; i++)
            {
                if (this.m_NoteBook[i].UniqueID == pGuid)
                {
                    return i + 1;
                }
            }
            return -1;
        }

        /// <summary>
        /// This function gets the object with the specified object ID on the page with the specified page number.
        /// </summary>
        /// <param name="pNum">page number</param>
        /// <param name="oNum">object number</param>
        /// <returns></returns>
        public object GetObjects(int pNum, int oNum)
        {
            // Not clamped: a page number outside 1..Count throws from the list indexer.
            return this.m_NoteBook[pNum - 1].GetItem(oNum);
        }

        /// <summary>
        /// Adds the Page p to the end of the notebook.
        /// </summary>
        /// <param name="p">Page p</param>
        public void AddPage(Page p)
        {
            // The page is appended as given, with its own UniqueID.
            this.m_NoteBook.Add(p);
            this.isModified = true;
        }

        /// <summary>
        /// Removes the page from the notebook with the specified page number.
        /// </summary>
        /// <param name="pNum">page number</param>
        public void RemovePage(int pNum)
        {
            // Clamped like GetPages(int), so an out-of-range number removes the first or last
            // page; an empty notebook throws.
            if (pNum < 1) { pNum = 1; }
            else if (pNum > this.m_NoteBook.Count) { pNum = this.m_NoteBook.Count; }
            this.m_NoteBook.RemoveAt(pNum - 1);
        }

        /// <summary>
        /// Inserts Page p into the notebook at the specified page number.
        /// </summary>
        /// <param name="pNum">Page number</param>
        /// <param name="p">Page p</param>
        public void InsertPage(int pNum, Page p)
        {
            // Past the end, blank pages fill the gap. Example: with 3 pages and pNum 6, pages 4
            // and 5 are blank and p becomes page 6. Otherwise p goes before the current page pNum.
            // A pNum of 0 or less makes Insert throw.
            if (m_NoteBook.Count < pNum)
            {
                while (m_NoteBook.Count < pNum - 1) { m_NoteBook.Add(new Page()); }
                m_NoteBook.Add(p);
            }
            else
            {
                m_NoteBook.Insert(pNum - 1, p);
            }
            this.isModified = true;
        }

        /// <summary>
        /// This function is used for pasting in pages.  It works just like insert except that the new page inherits the id from the page it was pasted over
        /// </summary>
        /// <param name="pNum"></param>
        /// <param name="p"></param>
        public void PastePage(int pNum, Page p)
        {
            // Before placing the page, link alias and caption, web panel URL and image slide text
            // are reduced by sanitizeString, so only printable ASCII text is pasted.
            foreach (GraphicsObject o in p.iList)
            {
                if(o.MyType == NordeDorType.Link)
                {
                    Link l = o as NordeDor.ElviLio.Graphics.Link;
                    string alias = l.Alias;
                    string caption = l.Caption;
                    bool removed = false;
                    removed = sanitizeString(ref caption);
                    // Both strings are always sanitized; the ternary keeps removed true if either
                    // call removed something.
                    removed = sanitizeString(ref alias) ? true : removed;
                    if(removed)
                    {
                        // One dialog is shown per link that lost characters.
                        MessageBox.Show(Resources.IllegalCharactersRemovedFromLink, Resources.NordeDor, MessageBoxButtons.OK);
                    }

                    l.Alias = alias;
                    l.Caption = caption;
                }
                else if (o.MyType == NordeDorType.WebPanel)
                {
                    WebPanel w = o as WebPanel;
                    string url = w.URL;
                    if (url != null)
                    {
                        if (sanitizeString(ref url))
                        {
                            MessageBox.Show(Resources.IllegalCharactersRemovedFromURL, Resources.NordeDor, MessageBoxButtons.OK);
                        }
                    }
                    // Assigned back even when null, which leaves a null URL unchanged.
                    w.URL = url;
                }
                else if (o.MyType == NordeDorType.Image)
                {
                    Image i = o as NordeDor.ElviLio.Graphics.Image;
                    string slideText = i.slideText;
                    if (slideText != null)
                    {
                        if (sanitizeString(ref slideText))
                        {
                            // Slide text changes are only logged; no dialog is shown.
                            Log.WriteError("Illegal Characters were removed from the slidetext for the image on this page.");
                        }
                    }
                    i.slideText = slideText;
                }
            }
            // Past the end the page gets a fresh ID. Example: with 2 pages and pNum 4, a blank
            // page 3 is added and p becomes page 4.
            if (m_NoteBook.Count < pNum)
            {
                while (m_NoteBook.Count < pNum - 1) { m_NoteBook.Add(new Page()); }
                p.UniqueID = Guid.NewGuid();
                m_NoteBook.Add(p);
            }
            else
            {
                // The pasted page takes the replaced page's UniqueID, so lookups by GUID through
                // GetPages(Guid) find the new content at the same position.
                p.UniqueID = this.m_NoteBook[pNum-1].UniqueID;
                m_NoteBook[pNum - 1] = p;
            }
            this.isModified = true;
        }

        /// <summary>
        /// This function adds a graphics object to the page with the specified page number.
        /// </summary>
        /// <param name="pNum">page number</param>
        /// <param name="o">graphics object</param>
        public void AddObject(int pNum, GraphicsObject o)
        {
            // Missing pages are created so page pNum exists; a pNum of 0 or less makes the index
            // throw.
            while (m_NoteBook.Count < pNum) { m_NoteBook.Add(new Page()); }
            m_NoteBook[pNum - 1].AddItem(o);
            // The type test is exact, so subclasses of ClrObj do not set the flag.
            if (o.GetType() == typeof(NordeDor.ElviLio.Graphics.ClrObj))
            {
                m_ContainsClearObj = true;
            }
            this.isModified = true;
        }

        /// <summary>
        /// This function adds a list of graphics objects to the page with the specified page number.
        /// </summary>
        /// <param name="pNum">page number</param>
        /// <param name="oList">list of graphics objects</param>
        public void AppendObjects(int pNum, List<GraphicsObject> oList)
        {
            // Same padding as AddObject; appended objects are not checked for ClrObj.
            while (m_NoteBook.Count < pNum) { m_NoteBook.Add(new Page()); }
            m_NoteBook[pNum - 1].AddItem(oList);
            this.isModified = true;
        }

        /// <summary>
        /// This function returns the count of the number of pages in the notebook.
        /// </summary>
        /// <returns></returns>
        public int Count()
        {
            // Number of pages, including blank pages added by padding.
            return m_NoteBook.Count;
        }

        /// <summary>
        /// This function removes the audio link that the page is linked with such that the audio object ID is 0.
        /// </summary>
        public void ClearAudio()
        {
            // Clears the notebook's audio link and every page's audio references; isModified is
            // left unchanged.
            AudioID = Guid.Empty;
            foreach (Page P in this.m_NoteBook)
            {
                P.RemoveAudioReferences();
            }
        }

        /// <summary>
        /// This function Saves a notebook under the local file name that was in use when the notebook was loaded or last saved.
        /// </summary>        
        /// <returns></returns>
        public int Save()
        {
            // Saves to the server. Clear and undo objects are removed and m_ImageList is rebuilt
            // before serializing, so the XML and the image list sent with it agree.
            this.m_RetCode = Errors.DK_ERR_NONE;
            // Waits for any image thread, so the page image references and lists are not changed
            // while they are serialized.
            this.JoinImageThread();
            RemoveClearObjs();
            RemoveUndos();
            List<System.Guid> imgList = UpdateImageInfo();
            // No image bytes go into the server XML; the server gets the images through their IDs.
            this.m_Images = null;                      
            // Earlier image upload problems are retried before the notebook itself is sent.
            if (this.CheckDataBaseForImages)
            {
                this.m_RetCode = StoreImagesToDB(imgList);
                if (this.m_RetCode != Errors.DK_ERR_NONE)
                {
                    return this.m_RetCode;
                }
            }
            if (this.m_NoteBook != null)
            {
                // An empty page list is set to null so no DATA element is written, and an empty
                // list is put back after serialization.
                if (this.m_NoteBook.Count == 0)
                {
                    this.m_NoteBook = null;
                }
                else
                {
                    // TrimExcess only shrinks the list's spare capacity; the pages are unchanged.
                    this.m_NoteBook.TrimExcess();
                }
            }
            NordeDorSerializeArgs args = new NordeDorSerializeArgs();
            args.Type = NordeDorArgType.SerializeString;
            args.Data = string.Empty;
            // Serializing to a string leaves the XML in args.Data.
            this.m_RetCode = Serialize(args);
            // The empty list is restored before the error check, so a failed serialize still
            // leaves a usable page list.
            if (this.m_NoteBook == null)
            {
                this.m_NoteBook = new List<Page>();
            }
            if (this.m_RetCode != Errors.DK_ERR_NONE)
            {
                return this.m_RetCode;
            }
            ServerConnection.srv.Advise(myEventSink);
            // Sends m_ImageList, which is null when no page holds an image.
            this.m_RetCode = ServerConnection.srv.SaveNoteBook(ServerConnection.NodeID, this.m_ClassID, this.fileName, args.Data, 0, this.m_ImageList);
            ServerConnection.srv.Unadvise(myEventSink);
            if (this.m_RetCode != Errors.DK_ERR_NONE)
            {
                return this.m_RetCode;
            }
            // Flags are updated only after the server accepts the save.
            this.isModified = false;
            this.hasBeenSaved = true;
            return this.m_RetCode;
        }

        /// <summary>
        /// Like Save(), but for the given user. It neither waits for the image thread nor uploads
        /// pending images, and it sends the image list copy taken before serializing.
        /// </summary>
        public int SaveAMNoteBook(string userID)
        {
            this.m_RetCode = Errors.DK_ERR_NONE;
            RemoveClearObjs();
            RemoveUndos();
            List<System.Guid> imgList = UpdateImageInfo();
            this.m_Images = null;
            if (this.m_NoteBook != null)
            {
                if (this.m_NoteBook.Count == 0)
                {
                    this.m_NoteBook = null;
                }
                else
                {
                    this.m_NoteBook.TrimExcess();
                }
            }
            NordeDorSerializeArgs args = new NordeDorSerializeArgs();
            args.Type = NordeDorArgType.SerializeString;
            args.Data = string.Empty;
            this.m_RetCode = Serialize(args);
            if (this.m_NoteBook == null)
            {
                this.m_NoteBook = new List<Page>();
            }
            if (this.m_RetCode != Errors.DK_ERR_NONE)
            {
                return this.m_RetCode;
            }
            this.m_RetCode = ServerConnection.srv.SaveAMNoteBook(ServerConnection.NodeID, this.m_ClassID, userID, this.fileName, args.Data, 0, imgList);
            if (this.m_RetCode != Errors.DK_ERR_NONE)
            {
                return this.m_RetCode;
            }

            this.isModified = false;
            this.hasBeenSaved = true;
            return this.m_RetCode;
        }

        /// <summary>
        /// This function saves a Notebook in the specified file name.
        /// </summary>
        /// <param name="fileName">path and/or file name</param>
        /// <returns></returns>
        public int Save(string fileName)  // notebook save
        {
            try
            {
                this.JoinImageThread();
                RemoveClearObjs();
                RemoveUndos();
                // The returned copy is not needed; the call matters because it rebuilds
                // m_ImageList from the pages.
                UpdateImageInfo();
                // The bytes are rebuilt below, in the order of the freshly built m_ImageList.
                this.m_Images = null;
                if (this.m_NoteBook != null)
                {
                    if (this.m_NoteBook.Count == 0)
                    {
                        this.m_NoteBook = null;
                    }
                    else
                    {
                        this.m_NoteBook.TrimExcess();
                    }
                }
                if (m_ImageList != null)
                {
                    // One entry is added for every GUID even when no bytes were found, so IMGS
                    // index i still pairs with IMGD index i, as LoadImagesIntoCache expects.
                    for (int i = 0; i < m_ImageList.Count; i++)
                    {
                        string tmpImageName = this.m_ImageList[i].ToString();
                        Byte[] tmpImageByte = null;
                        if (!RetrieveImage(tmpImageName, ref tmpImageByte))
                        {
                            if (ServerConnection.srv != null)
                            {
                                ServerConnection.srv.GetImage(ServerConnection.NodeID, this.m_ImageList[i], ref tmpImageByte);
                            }
                        }
                        if (m_Images == null)
                        {
                            m_Images = new List<byte[]>();
                        }
                        m_Images.Add(tmpImageByte);
                    }
                }
                if (m_Images != null)
                {
                    // An empty list is set to null so no IMGS element is written.
                    if (m_Images.Count == 0)
                    {
                        this.m_Images = null;
                    }
                    else
                    {
                        this.m_Images.TrimExcess();
                    }
                }
                // The field gets the bare name, while the serializer below writes to the full path
                // held in the parameter of the same name.
                this.fileName = NoteBook.TrimFileName(fileName);
                if (this.IsShared)
                {
                    if (this.fileName.Trim().EndsWith(Resources.SharedNotebook, System.StringComparison.OrdinalIgnoreCase))
                    {
                        this.PreparedNotesFileName = this.fileName;
                    }
                    else
                    {
                        this.PreparedNotesFileName = this.fileName + " " + Resources.SharedNotebook;
                    }
                }
                else
                {
                    this.PreparedNotesFileName = this.fileName;
                }
                NordeDorSerializeArgs args = new NordeDorSerializeArgs();
                args.Type = NordeDorArgType.SerializeFile;
                args.Data = fileName;
                // Serializes the notebook to the given path.
                this.m_RetCode = Serialize(args);
                if (this.m_NoteBook == null)
                {
                    this.m_NoteBook = new List<Page>();
                }
                if (this.m_RetCode != Errors.DK_ERR_NONE)
                {
                    return this.m_RetCode;
                }
                this.isModified = false;
                this.hasBeenSaved = true;
                GC.Collect();   // added to garbage collect the images
            }
            catch (Exception ex)
            {
                // Exceptions are logged, not rethrown, and the caller gets DK_ERR_INCOMPATIBLE.
                Log.WriteException(ex);
                this.m_RetCode = Errors.DK_ERR_INCOMPATIBLE;
            }
            return this.m_RetCode;
        }

        /// <summary>
        /// Imports a notebook and processes the images and saves it.
        /// </summary>
        /// <param name="version">Version</param>
        /// <param name="classID">Class ID</param>
        /// <returns></returns>
        [Obsolete]
        public int ImportNoteBook(string version, Guid classID)
        {
            // Takes the embedded images of a notebook already held in memory, matches or uploads
            // them on the server synchronously, then saves through Save(). The returned code is
            // whatever Save() last left in m_RetCode.
            this.MyType = NordeDorType.NoteBook;
            this.m_RetCode = Errors.DK_ERR_NONE;
            this.m_ClassID = classID;
            this.ProcessRetrieveImagesSpecial();
            this.isModified = false;
            this.m_Version = version;
            this.Save();
            return this.m_RetCode;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// This is where the program converts the notebook into the proper format for the current program version.
        /// </summary>
        private void ConvertMe()
        {
            // The RichTextBox is used only to turn plain footnote text into RTF through its Text
            // and Rtf properties, and it is disposed at the end.
            System.Windows.Forms.RichTextBox tmpRtb = new RichTextBox();
            bool containsMathType = false;
            foreach (Page P in this.NBData)
            {
                // Collected over all pages, so the warning below is shown at most once per
                // notebook.
                containsMathType |= P.ContainsMathType();
                
                // move contents in footnotes to margin
                if (P.FootNotes != null)
                {
                    tmpRtb.Text = P.FootNotes;
                    if (P.margin == null)
                    {
                        // A page without a margin gets one created with Guid.Empty before its
                        // contents are set.
                        P.margin = new Margin(System.Guid.Empty);
                    }
                    // Replaces any earlier margin text with the footnote text as RTF.
                    P.margin.TextModeContentsMod = tmpRtb.Rtf;
                }
                List<RichText> RTList = new List<RichText>();
                List<EditObj> EditList = new List<EditObj>();
                foreach (NordeDorObject DO in P.GetItems())
                {
                    // can't convert RFTObjs to center text so just flag all images as needing converted
                    if (DO.MyType == NordeDorType.Image)
                    {
                        ((Image)DO).NeedsConverted = true;
                    }
                    if (DO.MyType == NordeDorType.RichText)
                    {
                        RTList.Add(DO as RichText);
                        RichText R = (RichText)DO;
                        // The scale factor is 1024 divided by the object's pWidth; for example, a
                        // pWidth of 512 gives 2.0.
                        R.RTF = RichText.stripTabs(R.RTF, R.Width, R.Height, true, 1024D / R.pWidth);
                        // The version stamp records that this rich text object has been processed.
                        R.Version = Application.ProductVersion;
                     }
                    if (DO.MyType == NordeDorType.EditObj)
                    {
                        EditList.Add(DO as EditObj);
                        foreach (EditDet ED in ((EditObj)DO).EditList)
                        {
                            EditObj R = (EditObj)DO;
                            // Entries that already carry a version are skipped, so their tabs are
                            // not stripped twice.
                            if (ED.Version == null)
                            {
                                // Removable edit objects are sized to the full 1024 by 768 area
                                // and pass false, while fixed ones use their own box and pass
                                // true. Example: ptStart (100,50) and ptEnd (400,250) give 300 by
                                // 200.
                                ED.Rtf = RichText.stripTabs(ED.Rtf, R.isRemovable ? 1024 : R.ptEnd.X - R.ptStart.X, R.isRemovable ? 768 : R.ptEnd.Y - R.ptStart.Y, (R.isRemovable) ? false : true, 1024D / R.pWidth);
                                ED.Version = Application.ProductVersion;
                            }
                        }
                    }
                }
                // Edit objects are examined only on pages that have rich text objects.
                bool removeExtraLineEditObjs = RTList.Count > 0;
                List<EditObj> RemoveList = new List<EditObj>();
                if (removeExtraLineEditObjs)
                {
                    foreach (EditObj eo in EditList)
                    {
                        bool needsRemoved = false;
                        // Candidates are fixed, non-removable edit objects with at most one
                        // EditDet.
                        if (!eo.isRemovable && eo.EditList.Count <= 1)
                        {
                            foreach (EditDet ed in eo.EditList)
                            {
                                if (ed.ObjectID_String != null)
                                {
                                    bool foundRT = false;
                                    foreach (RichText rt in RTList)
                                    {
                                        // An edit object is marked when its EditDet's
                                        // ObjectID_String names a rich text object on the same
                                        // page.
                                        if (rt.UniqueID == new Guid(ed.ObjectID_String))
                                        {
                                            foundRT = true;
                                            // Inside this branch removeExtraLineEditObjs is true,
                                            // so the test comes down to whether there is exactly
                                            // one EditDet.
                                            needsRemoved = (removeExtraLineEditObjs == true && eo.EditList.Count == 1) ? true : false;
                                            break;
                                        }
                                    }
                                    if (foundRT)
                                    {
                                        break;
                                    }
                                }
                            }
                            if (needsRemoved)
                            {
                                // The objects collected here stay on the page; the loop below only
                                // lowers their bottom edge.
                                RemoveList.Add(eo);
                            }
                        }
                    }
                }
                // if there's an old chat box
                // fudge the size of the RTFObjs by 20 pixels so there's not overlap with old
                // chat boxes
                if (removeExtraLineEditObjs)
                {
                    foreach (RichText rt in RTList)
                    {
                        // Twenty units are added after converting to DIP and the result is
                        // converted back, so the increase is the same in DIP whatever the
                        // ink-space scale.
                        rt.Height = InkSpaceConversion.DIPToInkSpace(InkSpaceConversion.InkSpaceToDIP(rt.Height) + 20);
                    }
                    foreach (EditObj eo in RemoveList)
                    {
                        // Edit objects without an end point are left unchanged.
                        if (!eo.isRemovable && eo.ptEnd != null)
                        {
                            eo.ptEnd.Y = InkSpaceConversion.DIPToInkSpace(InkSpaceConversion.InkSpaceToDIP(eo.ptEnd.Y) + 20);
                        }
                    }
                }
                
                // if we are only converting from 5.2, need to strip out tabs in margins and textonly mode
                if (P.TextModeContentsMod.Contains("\\tab"))
                {
                    // Text-mode contents use the full 1024 by 768 area with a scale of 1.
                    P.TextModeContentsMod = RichText.stripTabs(P.TextModeContentsMod, 1024, 768, false, 1);
                }
                if (P.TextModeContentsPart.Contains("\\tab"))
                {
                    P.TextModeContentsPart = RichText.stripTabs(P.TextModeContentsPart, 1024, 768, false, 1);
                }

                // The page is stamped with the running program version after all its objects are
                // converted.
                P.Version = Application.ProductVersion;
            }
            // Shown only when some page's ContainsMathType returned true; answering Yes opens a
            // help page in the default browser.
            if (containsMathType && (MessageBox.Show(Resources.CommonMathTypeError, Resources.NordeDor, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == System.Windows.Forms.DialogResult.Yes))
            {
                try
                {
                    //open the url in the user's default browser
                    System.Diagnostics.Process.Start("https://support.example/solutions/mathtype");
                }
                catch
                {
                    // Any failure to start the browser shows an error dialog and conversion goes
                    // on.
                    MessageBox.Show(Resources.ErrorOpeningLink, Resources.NordeDor);
                }
            }
            tmpRtb.Dispose();
        }        

        /// <summary>
        /// This function is used when opening an older notebook.  
        /// It moves the NORDEDOR_NB50 node to where it needs to go.
        /// </summary>
        /// <param name="x"></param>
        private void CheckRootNode(ref System.Xml.XmlDocument x, ref string nbImage, string version)
        {
            // Rebuilds a document whose root is NORDEDOR_NOTEBOOK, in any case, under a new
            // NORDEDOR_NB50 root that carries VRSN. The old root's children are copied in order,
            // and other roots are left untouched. It sets m_NeedsConverted so the constructor runs
            // ConvertMe.
            System.Xml.XmlDocument newDoc = new XmlDocument();
            if(x.DocumentElement.Name.ToLower() == "nordedor_notebook")
            {
                this.m_NeedsConverted = true;
                // The new root is created in the old document and carries VRSN set to the running
                // program's version.
                XmlNode newNode = x.CreateNode(XmlNodeType.Element, "NORDEDOR_NB50", null);
                XmlAttribute newAttr = x.CreateAttribute("VRSN");
                newAttr.Value = version;
                newNode.Attributes.Append(newAttr);
                // ImportNode copies the node into newDoc, which has no XML declaration of its own.
                newDoc.AppendChild(newDoc.ImportNode(newNode, true));
                // When the first child is the XML declaration the root is the second child;
                // otherwise the root is the first child. Example: <?xml ...?><NORDEDOR_NOTEBOOK>
                // takes the first branch.
                if (x.ChildNodes.Item(0).Name.ToLower() == "xml")
                {
                    for (int i = 0; i < x.ChildNodes.Item(1).ChildNodes.Count; i++)
                    {
                        // Children are appended in their original order, so the page order is
                        // kept.
                        newDoc.ChildNodes.Item(0).AppendChild(newDoc.ImportNode(x.ChildNodes.Item(1).ChildNodes.Item(i),true));
                    }
                }
                else
                {
                    for (int i = 0; i < x.ChildNodes.Item(0).ChildNodes.Count; i++)
                    {
                        newDoc.ChildNodes.Item(0).AppendChild(newDoc.ImportNode(x.ChildNodes.Item(0).ChildNodes.Item(i), true));
                    }
                }
                x = newDoc;
                // Both ref arguments are replaced, and the caller deserializes the rebuilt text.
                nbImage = x.InnerXml;
            }
        }

        /// <summary>
        /// This function removes any clear objects since they are no longer required and were removed in version 3.0.
        /// </summary>
        private void RemoveClearObjs()
        {
            // Only pages and margins that report clear objects are visited, and only when
            // AddObject has recorded one.
            if (this.m_ContainsClearObj)
            {
                for (int i = 0; i < this.m_NoteBook.Count; i++)
                {
                    Page P = (Page)this.m_NoteBook[i];
                    if (P.ContainsClearObj)
                    {
                        P.RemoveClearObjs();
                    }
                    if (P.margin != null && P.margin.ContainsClearObj)
                    {
                        P.margin.RemoveClearObjs();
                    }
                }
            }
        }

        private void RemoveUndos()
        {
            // Undo data is stripped from every page before a save, so it never reaches the
            // serialized notebook.
            foreach (Page P in this.m_NoteBook)
            {
                if (P.ContainsUndo)
                {
                    P.RemoveUndos();
                }
            }
        }

        /// <summary>
        /// This function sorts the current images in the notebook out
        /// </summary>        
        /// <returns></returns>
        internal List<System.Guid> UpdateImageInfo()
        {
            // Walks the pages in order and keeps each GUID's first occurrence. Example: page 1
            // with [A,B] and page 2 with [B,C] give [A,B,C]. With no images, m_ImageList becomes
            // null and null is returned; otherwise the caller gets an independent copy.
            List<System.Guid> newList = null;
            this.m_ImageList = new List<System.Guid>();
            for (int i = 0; i < this.m_NoteBook.Count; i++)
            {
                Page P = (Page)this.m_NoteBook[i];
                if (P.ContainsImage())
                {
                    List<System.Guid> gList = P.GetImageGuids();
                    for (int j = 0; j < gList.Count; j++)
                    {
                        if (!this.m_ImageList.Contains(gList[j]))
                        {
                            this.m_ImageList.Add(gList[j]);
                        }
                    }
                }
            }
            if (this.m_ImageList.Count == 0)
            {
                this.m_ImageList = null;
            }
            else
            {
                this.m_ImageList.TrimExcess();
                newList = new List<System.Guid>(this.m_ImageList);
            }
            return newList;
        }

        private void RetrieveImages(bool isLocal, bool DoNotThread)
        {
            // A local notebook first writes its embedded bytes to the cache and then matches them
            // against the server; a server notebook fetches whatever the cache lacks. DoNotThread
            // runs either path on the caller's thread.
            if (isLocal)
            {
                LoadImagesIntoCache();
                if (!DoNotThread)
                {
                    // The thread is stored in m_ImgThread so JoinImageThread, Dispose and the save
                    // methods can wait for it.
                    this.m_ImgThread = new Thread(new ThreadStart(this.ProcessRetrieveImagesSpecial));
                    this.m_ImgThread.Name = "ImageProcessingThread";
                    this.m_ImgThread.Start();
                }
                else
                {
                    this.ProcessRetrieveImagesSpecial();
                }
            }
            else
            {
                if (!DoNotThread)
                {
                    this.m_ImgThread = new Thread(new ThreadStart(this.ProcessRetrieveImages));
                    this.m_ImgThread.Name = "ImageProcessingThread";
                    this.m_ImgThread.Start();
                }
                else
                {
                    this.ProcessRetrieveImages();
                }
            }
        }

        private void ProcessRetrieveImages()
        {
            // For each GUID, a file already in the cache is used as is; otherwise the image is
            // fetched from the server and cached. Not-found images map to Guid.Empty, and
            // communication errors offer Retry or Cancel.
            this.m_ImagesRemaining = (this.m_ImageList != null) ? this.m_ImageList.Count : 0;
            try
            {
                // A new list each run, filled one entry per processed image in m_ImageList order.
                this.m_DBImageList = new List<System.Guid>();
                if (this.m_ImageList != null)
                {
                    // KILL_THREAD is checked only between images and between retries.
                    for (int i = 0; (i < this.m_ImageList.Count) && !KILL_THREAD; i++)
                    {
                        String tmpImageName = this.m_ImageList[i].ToString();
                        if (!ImageExists(tmpImageName))
                        {
                            do
                            {
                                byte[] imgBytes = null;
                                // A missing server connection gives DK_ERR_BADCLASS, which ends
                                // processing in the last branch.
                                this.m_ImageRetCode = (ServerConnection.srv != null) ? ServerConnection.srv.GetImage(ServerConnection.NodeID, this.m_ImageList[i], ref imgBytes) : Errors.DK_ERR_BADCLASS;
                                if (m_ImageRetCode == Errors.DK_ERR_NONE && imgBytes != null)
                                {
                                    StoreImage(tmpImageName, ref imgBytes);
                                    this.m_DBImageList.Add(this.m_ImageList[i]);
                                }
                                else if (m_ImageRetCode == Errors.DK_ERR_NOTFOUND || m_ImageRetCode == Errors.DK_ERR_FILE_NOT_FOUND)
                                {
                                    // Guid.Empty makes UpdateImageObject remap this image's
                                    // references to the empty GUID.
                                    this.m_DBImageList.Add(Guid.Empty);
                                    Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                }
                                else if(Errors.IsCommunicationError(m_ImageRetCode))
                                {
                                    Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                    // This dialog is shown from the image thread. Retry repeats
                                    // the request, since a communication error does not break the
                                    // loop, and Cancel returns, leaving the rest to the finally
                                    // block.
                                    System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(Errors.getMessage(m_ImageRetCode), Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                                    if (result == System.Windows.Forms.DialogResult.Cancel)
                                    {
                                        return;
                                    }
                                }
                                else
                                {
                                    if(m_ImageRetCode == Errors.DK_ERR_BADCLASS)
                                    {
                                        Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " ServerConnection.srv was nothing or no node");
                                    }
                                    else
                                    {
                                        Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                    }
                                    // Any other error stops the whole run; the finally block pads
                                    // and remaps what is left.
                                    return;
                                }
                                // Success and not-found both end the retry loop for this image.
                                if (!Errors.IsCommunicationError(m_ImageRetCode))
                                {
                                    break;
                                }
                            } while (!KILL_THREAD);
                        }
                        else
                        {
                            this.m_DBImageList.Add(this.m_ImageList[i]);
                        }
                        // Example: after item 3 of 10 (i = 2), 7 remain.
                        this.m_ImagesRemaining = this.m_ImageList.Count - (i + 1);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            finally
            {
                // Example: with 10 GUIDs and a cancel after 4 entries, 6 remain; this is computed
                // before the padding below, so HasAllImages stays false.
                if (HasAllImages == false)
                {
                    this.m_ImagesRemaining = this.m_ImageList.Count - this.m_DBImageList.Count;
                }


                // Unprocessed images keep their original GUIDs, so their page references stay as
                // they were.
                if (this.m_ImageList.Count > this.m_DBImageList.Count)
                {
                    for (int j = this.m_DBImageList.Count; j < this.m_ImageList.Count; j++)
                    {
                        Guid blank = this.m_ImageList[j];
                        this.m_DBImageList.Add(blank);
                    }
                }
                // Runs even after a cancel or an exception, so the pages are always remapped
                // against lists of equal length.
                this.UpdateImageObject();

                if (HasAllImages == false) // retrieve images failed for some reason
                {
                    Log.WriteError("ProcessRetrieveImages failed.");
                    if (KILL_THREAD == true)
                    {
                        Log.WriteError("ProcessRetrieveImages was killed by KILLTHREAD");
                    }
                    else
                    {
                        // The user is told only when the run stopped for a reason other than
                        // KILL_THREAD.
                        System.Windows.Forms.MessageBox.Show(Resources.ErrorRetrievingImages, Resources.NordeDor);
                    }
                }
            }            
        }

        /// <summary>
        /// Used for notebooks opened from a local file. Images with embedded bytes are matched on
        /// the server by their properties, uploaded under their own GUID when new, and mapped to
        /// the server's GUID when found. Images without bytes are fetched like in
        /// ProcessRetrieveImages. Upload or check failures raise CheckDataBaseForImages so Save()
        /// tries again.
        /// </summary>
        private void ProcessRetrieveImagesSpecial()
        {
            this.m_ImagesRemaining = (this.m_ImageList != null) ? this.m_ImageList.Count : 0;
            // Cleared at the start and raised again by any failure below.
            this.m_CheckDataBaseForImages = false;
            try
            {
                if (this.m_ImageList != null && this.m_ImageList.Count != 0)
                {
                    this.m_DBImageList = new List<System.Guid>();
                    for (int i = 0;i < this.m_ImageList.Count && !KILL_THREAD; i++)
                    {
                        // Bytes are paired by index; when IMGS is shorter than IMGD, the extra
                        // GUIDs are treated as having no embedded bytes.
                        Byte[] imgData = (this.m_Images != null && this.m_Images.Count > i) ? this.m_Images[i] : null;
                        if (imgData != null)
                        {
                            int imgWidth = 0;
                            int imgHeight = 0;
                            int imgBitDepth = 0;
                            int imgByteNum = 0;
                            Guid newGuid = Guid.Empty;
                            NordeDor.ElviLio.Graphics.Image.GetImageProperties(imgData, ref imgWidth, ref imgHeight, ref imgBitDepth, ref imgByteNum);
                            Boolean imageExists = true;
                            // imageExists starts true, so if the call leaves it unchanged the
                            // image is treated as already stored.
                            this.m_ImageRetCode = (ServerConnection.srv != null) ? ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgWidth, imgHeight, imgBitDepth, imgByteNum, ref newGuid, ref imageExists) : Errors.DK_ERR_BADCLASS;
                            if (this.m_ImageRetCode == Errors.DK_ERR_NONE)
                            {
                                // No match on the server, so the image is uploaded under its own
                                // GUID.
                                if (!imageExists)
                                {
                                    if (imgData != null)
                                    {
                                        this.m_ImageRetCode = (ServerConnection.srv != null) ? ServerConnection.srv.SaveImage(ServerConnection.NodeID, imgData, imgWidth, imgHeight, imgBitDepth, this.m_ImageList[i]) : Errors.DK_ERR_BADCLASS;
                                        if (this.m_ImageRetCode != Errors.DK_ERR_NONE)
                                        {
                                            if (this.m_ImageRetCode == Errors.DK_ERR_PRIMARY_KEY) // Primary Key Violation
                                            {
                                                Log.WriteError(this.m_ImageRetCode, "Received Primary Key Violation, checking once more if image already exists");

                                                this.m_ImageRetCode = (ServerConnection.srv != null) ? ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgWidth, imgHeight, imgBitDepth, imgByteNum, ref newGuid, ref imageExists) : Errors.DK_ERR_BADCLASS;
                                                if (this.m_ImageRetCode == Errors.DK_ERR_NONE)
                                                {
                                                    if (imageExists == true)
                                                    {
                                                        // A match under a different GUID is cached under
                                                        // that GUID and mapped to it; continue skips the
                                                        // shared add below. A match under the same GUID
                                                        // falls through and maps to itself.
                                                        if (newGuid != this.m_ImageList[i])
                                                        {
                                                            this.StoreImage(newGuid.ToString(), ref imgData);
                                                            this.m_DBImageList.Add(newGuid);
                                                            this.m_ImagesRemaining = this.m_ImageList.Count - (i + 1);
                                                            continue;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        Log.WriteError("Error - ProcessRetrieveImagesSpecial: Received primary key constraint exception but image does not exist.  IMGID: " + this.m_ImageList[i].ToString());
                                                    }
                                                }
                                                else
                                                {
                                                    Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Error saving image to the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                                    this.m_CheckDataBaseForImages = true;
                                                }
                                            }
                                            else
                                            {
                                                Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Error saving image to the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                                this.m_CheckDataBaseForImages = true;
                                            }
                                        }
                                    }
                                    // Whether the upload worked or not, the image maps to its own
                                    // GUID.
                                    newGuid = this.m_ImageList[i];
                                }
                                else
                                {
                                    // A match already on the server is cached under the server's
                                    // GUID so the remapped reference resolves locally.
                                    if (newGuid != this.m_ImageList[i])
                                    {
                                        this.StoreImage(newGuid.ToString(), ref imgData);
                                    }
                                }
                                this.m_DBImageList.Add(newGuid);
                            }
                            else
                            {
                                // A failed check keeps the original GUID and raises the flag so a
                                // later Save() retries.
                                Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Error checking image on the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                this.m_CheckDataBaseForImages = true;
                                this.m_DBImageList.Add(this.m_ImageList[i]);
                            }
                        }
                        else
                        {
                            // No embedded bytes, so the image is fetched from the server, retrying
                            // on communication errors until KILL_THREAD is set.
                            do
                            {
                                this.m_ImageRetCode = (ServerConnection.srv != null) ? ServerConnection.srv.GetImage(ServerConnection.NodeID, this.m_ImageList[i], ref imgData) : Errors.DK_ERR_BADCLASS;
                                if (this.m_ImageRetCode == Errors.DK_ERR_NONE)
                                {
                                    StoreImage(this.m_ImageList[i].ToString(), ref imgData);
                                    this.m_DBImageList.Add(this.m_ImageList[i]);
                                }
                                else if (m_ImageRetCode == Errors.DK_ERR_NOTFOUND || m_ImageRetCode == Errors.DK_ERR_FILE_NOT_FOUND)
                                {
                                    this.m_DBImageList.Add(Guid.Empty);
                                    Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                }
                                else
                                {
                                    if (Errors.IsCommunicationError(m_ImageRetCode))
                                    {
                                        Log.WriteError("Error - ProcessRetrieveImagesSpecial:  Comm Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                        System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(Errors.getMessage(m_ImageRetCode), Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                                        if (result != System.Windows.Forms.DialogResult.Cancel)
                                        {
                                            // continue in a do-while goes to the loop condition,
                                            // which repeats the request while the error is a
                                            // communication error and the thread has not been
                                            // stopped.
                                            continue;
                                        }
                                        else
                                        {
                                            return;
                                        }
                                    }
                                    else
                                    {
                                        if (m_ImageRetCode == Errors.DK_ERR_BADCLASS)
                                        {
                                            Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " ServerConnection.srv was nothing or no node");
                                        }
                                        else
                                        {
                                            Log.WriteError("Error - ProcessRetrieveImages:  Error Getting image from the server.  IMGID: " + this.m_ImageList[i].ToString() + " " + this.m_ImageRetCode);
                                        }
                                        return;
                                    }
                                }
                            } while (Errors.IsCommunicationError(m_ImageRetCode) && !KILL_THREAD);
                        }
                        // Progress after each image, as in ProcessRetrieveImages.
                        this.m_ImagesRemaining = this.m_ImageList.Count - (i + 1);
                    }
                }
                // Reached only when no early return or exception occurred.
                this.m_ImagesRemaining = 0;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            finally
            {
                if (HasAllImages == false)
                {
                    // Remaining is computed before padding, as in ProcessRetrieveImages.
                    this.m_ImagesRemaining = this.m_ImageList.Count - this.m_DBImageList.Count;
                }

                if (this.m_ImageList.Count > this.m_DBImageList.Count)
                {
                    for (int j = this.m_DBImageList.Count; j < this.m_ImageList.Count; j++)
                    {
                        Guid blank = this.m_ImageList[j];
                        this.m_DBImageList.Add(blank);
                    }
                }
                

                // Remaps the pages to the GUIDs gathered above, including padding for images that
                // were not processed.
                this.UpdateImageObject();

                if (HasAllImages == false) // retrieve images failed for some reason
                {
                    Log.WriteError("ProcessRetrieveImagesSpecial failed.");
                    if (KILL_THREAD == true)
                    {
                        Log.WriteError("ProcessRetrieveImagesSpecial was killed by KILLTHREAD");                                               
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(Resources.ErrorRetrievingImages, Resources.NordeDor);
                    }
                }
            }           
        }

        private void LoadImagesIntoCache()
        {
            // Writes each embedded image to the cache under the GUID at the same index in
            // m_ImageList, which relies on IMGS and IMGD pairing by index. Null entries are
            // skipped, and existing files only have their timestamp updated.
            if (m_Images != null)
            {
                for (int i = 0; i < m_Images.Count; i++)
                {
                    string tmpImageName = m_ImageList[i].ToString();
                    Byte[] tmpImage = m_Images[i];
                    if (tmpImage != null)
                    {
                        StoreImage(tmpImageName, ref tmpImage);
                    }
                }
            }
        }

        /// <summary>
        /// This function joins the image processing thread.
        /// </summary>
        public void JoinImageThread()
        {
            // An unstarted thread is left in place; a started one is waited for, which blocks the
            // caller until the image loop ends, including while a retry dialog is open.
            if (m_ImgThread != null && m_ImgThread.ThreadState != ThreadState.Unstarted)
            {
                m_ImgThread.Join();
                m_ImgThread = null;
            }
        }

        private bool ImageExists(string fName)
        {
            // Presence of the cache file named by the GUID string is the only test of whether an
            // image is cached.
            return File.Exists(this.m_ImgLocation + fName);
        }

        private bool StoreImage(string name, ref Byte[] data)
        {
            // Writes the bytes only when no cache file of that name exists; an existing file has
            // its LastWriteTime set to now and its contents left as they are. Any exception,
            // including one from null data, gives false.
            bool isSuccess = true;
            Stream tmpWriteStrm = null;
            try
            {
                string ThisFile = this.m_ImgLocation + name;                
                if (!ImageExists(name))
                {
                    tmpWriteStrm = new FileStream(ThisFile, FileMode.Create, FileAccess.Write, FileShare.ReadWrite);
                    tmpWriteStrm.Write(data, 0, data.Length);
                    tmpWriteStrm.Flush();
                }
                else
                {
                    System.IO.FileInfo tmpFileInfo = new System.IO.FileInfo(ThisFile);
                    tmpFileInfo.LastWriteTime = System.DateTime.Now;
                }
            }
            catch
            {
                isSuccess = false;
            }
            finally 
            {
                if (tmpWriteStrm != null)
                {
                    tmpWriteStrm.Close();
                }
            }
            return isSuccess;
        }

        private bool RetrieveImage(string name, ref byte[] data)
        {
            // Reads the whole cache file into a new array. Returns false when the file is missing
            // or reading throws, leaving data as the catch found it.
            bool isSuccess = true;
            Stream tmpReadStrm = null;
            try
            {
                string ThisFile = this.m_ImgLocation + name;
                if (ImageExists(name))
                {
                    tmpReadStrm = new FileStream(ThisFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                    data = new Byte[tmpReadStrm.Length];
                    tmpReadStrm.Position = 0;
                    tmpReadStrm.Read(data, 0, Convert.ToInt32(tmpReadStrm.Length));
                }
                else
                {
                    isSuccess = false;
                }
            }
            catch
            {
                isSuccess = false;
            }
            finally
            {
                if (tmpReadStrm != null)
                {
                    tmpReadStrm.Close();
                }
            }
            return isSuccess;
        }               

        /// <summary>
        /// This function updates the objects to reference an actual address in the computers memory rather than the Database 
        /// it needs to be called after the above function has ran.
        /// </summary>
        /// <returns></returns>
        private int UpdateImageObject()
        {
            // Hands the two parallel lists to every page that holds an image, which lets each page
            // swap m_ImageList[i] for m_DBImageList[i]; it always returns DK_ERR_NONE.
            for (int i = 0; i < this.m_NoteBook.Count; i++)
            {
                Page P = (Page)this.m_NoteBook[i];
                if (P.ContainsImage())
                {
                    P.UpdateImageObject(this.m_ImageList, this.m_DBImageList);
                }
            }
            return Errors.DK_ERR_NONE;
        }
        #endregion
        #region ControlsObject Members

        public override ControlsObject Copy()
        {
            // MemberwiseClone copies every field by reference; pages and chat messages are then
            // deep-copied, while image lists, the thread and the event sink stay shared with the
            // original.
            NoteBook c = (NoteBook)this.MemberwiseClone();
            c.ChatMessages = new List<NordeDor.ElviLio.Commands.Chat>();
            for (int i = 0; i < this.ChatMessages.Count; i++)
            {
                c.ChatMessages.Add(this.ChatMessages[i].Copy() as NordeDor.ElviLio.Commands.Chat);
            }
            c.m_NoteBook = new List<Page>();
            for (int i = 0; i < m_NoteBook.Count; i++)
            {
                c.m_NoteBook.Add(m_NoteBook[i].Copy() as Page);
            }
            return c;
        }
        #endregion

        #region Helper methods
        /// <summary>
        /// This function removes the path from a file name
        /// </summary>
        /// <param name="fileName">name of the file</param>
        /// <returns></returns>
        public static string TrimFileName(string fileName)
        {
            // this removes the path from the file name and returns the file name
            string anyDir = @"^.*\\";
            // The greedy pattern strips everything up to the last backslash; forward slashes are
            // not treated as separators.
            string trimmed = System.Text.RegularExpressions.Regex.Replace(fileName, anyDir, "");
            string retVal = "";
            // Example: "C:\Notes\Week1.dyz" becomes "Week1.dyz" and then "Week1", since four
            // characters are cut. A ".pptx" name loses five. A trimmed name shorter than four
            // characters makes Remove throw.
            if (trimmed.EndsWith(".pptx", true, null) || trimmed.EndsWith(".dyn ", true, null) || trimmed.EndsWith(".dyz ", true, null))
            {
                retVal = trimmed.Remove(trimmed.Length - 5, 5);
            }
            else
            {
                retVal = trimmed.Remove(trimmed.Length - 4, 4);
            }
            return retVal;
        }

        /// <summary>
        /// This functions removes characters ( / : * ? \ ) not allowed from file name
        /// </summary>
        /// <param name="fileName"> Name of the file</param>
        /// <returns></returns>
        public static string TrimIllegalChars(string fileName)
        {
            // replace these characters first w/ a space
            fileName = fileName.Replace(":", " ");
            // Each character is replaced by a space rather than removed, so the length stays the
            // same. Example: "a/b?.dyn" becomes "a b .dyn".
            fileName = fileName.Replace("/", " ");
            fileName = fileName.Replace("\\", " ");
            fileName = fileName.Replace("*", " ");
            fileName = fileName.Replace("?", " ");
            fileName = fileName.Replace("&"," ");

            // remove illegal characters
            foreach (char c in System.IO.Path.GetInvalidFileNameChars())
            {
                // The platform's invalid file-name characters are replaced as well, so the result
                // depends on the operating system.
                fileName = fileName.Replace(c, ' ');
            }
            return fileName;
        }

        /// <summary>
        /// Returns true if the fileName is a valid fileName, does not have any un-allowed characters.
        /// </summary>
        /// <param name="filename">filename</param>
        /// <returns></returns>
        public static bool ValidateFilename(string filename)
        {
            // A name is valid only when TrimIllegalChars leaves it unchanged; "Q&A" fails because
            // '&' is replaced.
            string trimmed = TrimIllegalChars(filename);
            if (trimmed != filename)
                return false;
            else
                return true;
        }
        /// <summary>
        /// This function removes the illegal XML characters from the given string.
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static bool sanitizeString(ref string str)
        {
            // A null string is left as is and reported as unchanged.
            if (str == null)
            {
                return false;
            }
            string sanitized = "";
            int asciiVal;
            bool removedChars = false;
            for (int i = 0; i < str.Length; i++)
            {
                asciiVal = str[i];
                // Keeps printable ASCII 32 to 126, turns carriage return (13) into a space and
                // drops everything else, including line feed, tab and non-ASCII letters. Example:
                // "a\r\nb" becomes "a b".
                if (asciiVal >= 32 && asciiVal <= 126)
                {
                    sanitized += str.Substring(i, 1);
                }
                else if (asciiVal == 13)
                {
                    sanitized += " ";
                }
            }
            // Returns true only when the text changed; the change is also logged.
            if (sanitized != str)
            {
                Log.WriteError("Illegal characters removed");
                removedChars = true;
            }
            str = sanitized;
            return removedChars;
        }
        #endregion
    }

}
