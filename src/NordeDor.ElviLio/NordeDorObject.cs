namespace NordeDor.ElviLio
{
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Windows.Forms;

    // NordeDor namespaces
    using NordeDor.ElviLio.Graphics;
    using NordeDor.ElviLio.Controls;
    using NordeDor.ElviLio.Client;
    using NordeDor.Common;
    using System.Runtime.Serialization.Formatters.Binary;
    using System;
    using System.IO;
    using System.IO.Compression;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;

    /// <summary>
    /// Base of everything a notebook or a session carries (pages, graphics, commands, print
    /// settings). The XML form comes from the XmlSerializer attributes of each class; Load reads
    /// it back into args.theType and Serialize writes it. A notebook file is written gzip
    /// compressed; NoteBook reads compressed and plain files.
    /// </summary>
    [Serializable]
    public abstract class NordeDorObject
    {
        private NordeDorType m_MyType;

        /// <summary>
        /// What the object is; each class sets it in its constructors, so it is not written.
        /// </summary>
        [XmlIgnore]
        public NordeDorType MyType
        {
            get { return m_MyType; }
            set { m_MyType = value; }
        }

        /// <summary>
        /// Reads an object of args.theType from args.Data (LoadString/SDLoadServer: XML text;
        /// SDLoadFile: a file path) or from args.DataStream (LoadStream). Unknown elements and
        /// attributes are skipped. On failure it returns null, with args.retCode and args.Message
        /// telling why.
        /// </summary>
        public static NordeDorObject Load(NordeDorLoadArgs args)
        {
            args.retCode = Errors.DK_ERR_NONE;
            try
            {
                XmlSerializer ser = new XmlSerializer(args.theType);
                switch (args.Type)
                {
                    case NordeDorArgType.LoadString:
                    case NordeDorArgType.SDLoadServer:
                        using (StringReader reader = new StringReader(args.Data))
                        {
                            return (NordeDorObject)ser.Deserialize(reader);
                        }
                    case NordeDorArgType.LoadStream:
                        return (NordeDorObject)ser.Deserialize(args.DataStream);
                    case NordeDorArgType.SDLoadFile:
                        using (FileStream fs = File.OpenRead(args.Data))
                        {
                            return (NordeDorObject)ser.Deserialize(fs);
                        }
                }
                args.retCode = Errors.DK_ERR_BADCLASS;
            }
            catch (FileNotFoundException ex)
            {
                args.retCode = Errors.DK_ERR_FILE_NOT_FOUND;
                args.Message = ex.Message;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                args.retCode = ex is OutOfMemoryException || ex.InnerException is OutOfMemoryException ? Errors.DK_ERR_ALLOC : Errors.DK_ERR_INCOMPATIBLE;
                args.Message = ex.Message;
            }
            return null;
        }

        /// <summary>
        /// Writes this object as XML: into args.Data (SerializeString, no declaration) or to the
        /// file path in args.Data (SerializeFile). Returns DK_ERR_NONE or the failure code.
        /// </summary>
        public int Serialize(NordeDorSerializeArgs args)
        {
            try
            {
                XmlSerializer ser = new XmlSerializer(GetType());
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                ns.Add(string.Empty, string.Empty);
                switch (args.Type)
                {
                    case NordeDorArgType.SerializeString:
                        StringBuilder sb = new StringBuilder();
                        using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
                        {
                            ser.Serialize(writer, this, ns);
                        }
                        args.Data = sb.ToString();
                        return Errors.DK_ERR_NONE;
                    case NordeDorArgType.SerializeFile:
                        using (FileStream fs = File.Create(args.Data))
                        using (Stream target = MyType == NordeDorType.NoteBook ? (Stream)new GZipStream(fs, CompressionMode.Compress) : fs)
                        {
                            ser.Serialize(target, this, ns);
                        }
                        return Errors.DK_ERR_NONE;
                }
                return Errors.DK_ERR_BADCLASS;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return ex is OutOfMemoryException || ex.InnerException is OutOfMemoryException ? Errors.DK_ERR_ALLOC : Errors.DK_ERR_INCOMPATIBLE;
            }
        }
    }

    /// <summary>
    /// The numeric values are explicit and have gaps. Existing numbers should be kept as they are,
    /// and new members given unused values.
    /// </summary>
    public enum NordeDorType
    {
        NoteBook = 0, Page = 1, Point = 2, Margin = 3, MCAnswer = 10, ParticipantControl = 11, Pointer = 12, AnswerManagement = 13,
        AutoSync = 14, PartBrowse = 15, AnonSub = 16, BackSet = 17, MBSync = 18, SessionConfig = 19, ViewNonSessionNB = 20,
        InsertNewPanelBefore = 21, RemoveSubmissions = 22, ShowMC = 23, DemoMode = 24, ChatTypeUpdate = 25, ChatInSessionUpdate = 26, MediaLateStart = 27, SharedControl = 28, DefaultNotebookName = 29, ForceSave = 30,
        Arrow = 50, CheckMark = 51, Circle = 52, Eraser = 53, Group = 54, Image = 55, Line = 56, Link = 57,
        Pen = 58, Rectangle = 59, Table = 60, Text = 61, AnswerBox = 62, WebPanel = 63, FilterPI = 64, RichText = 65, Highlight = 66,
        EditObj = 67, DelObj = 68, EditDet = 69, TimeStamp = 70, ClrObj = 71, Frame = 72, SetMCOptions = 73,
        PrintSettings = 74,
            Chat = 75,
            StatusObject = 76,
            StatusUpdate = 77,
            AvailableStatuses = 78,
            MediaClosed = 79,
            GroupPointerCircle = 80,
            GroupPanelManagement = 81,
            GroupMode = 82,
            StartAudio = 83,
            PageNav = 84,
            Animation = 85,
            AdvanceAnimation =86,
            EmbeddedPoll = 87,
            UndoPlaceHolder_Animation = 88,
            ShowTimer=89,
            OnTaskStatusObject=90,
            /// <summary>The single audio marker of a notebook made only to hold a recording.</summary>
            MBAudio = 91,
            // Other names of existing types.
            /// <summary>Kinds no class of this program makes; the client still tests for them.</summary>
            WbObject = 92, WPObject = 93, WbObjectEXT = 94, WbObjectMT = 95, WbObjectEXTMT = 96, MultipleChoice = 97,
            KeyboardNav = 98, DistancePlot = 99, ParticipantOneWayControl = 100, DESTINATIONBOX = 101, REQUESTSAVE = 102,
            RECORDACTION = 103, MANIPULATIVE = 104, SM_LEFT_DOC = 105, KeyFrame = 106, Video = 107, Audio = 108, EditObjList = 109,
            // Other names of existing types.
            Erase = Eraser, Modified = EditObj, MBWebViewer = WebPanel, NordeDorEmbeddedPoll = EmbeddedPoll, NordeDorLink = Link,
            RichTextBox = RichText, RTBText = RichText, rText = RichText, TableText = Table, ArrowPlot = Arrow, AnswerChoice = AnswerBox,
            BackgroundSetting = BackSet, FilterPIPermission = FilterPI, InsertNewPageBefore = InsertNewPanelBefore, SetupMC = SetMCOptions,
            SHAREDCNTRL = SharedControl, Browser = WebPanel, web = WebPanel, Poll = EmbeddedPoll, rtDelete = DelObj,
            EditObject = EditObj, dtEditObj = EditObj, rtEdit = EditObj, RemoveAllAnnotations = EditObj,
            dtPage = Page, dtPointerCommand = Pointer, dtGroupPointerCircle = GroupPointerCircle
    }

    /// <summary>
    /// Short and long text forms of a poll answer.
    /// </summary>
    public interface IPollAnswer
    {
        string ShortAnswer { get; set; }
        string LongAnswer { get; set; }
    }

    /// <summary>
    /// Different ways of serializing and loading objects.
    /// </summary>
    public enum NordeDorArgType
    {
        SerializeFile, SerializeString, SDLoadFile, SDLoadServer, LoadString,
        LoadStream
    }

}
