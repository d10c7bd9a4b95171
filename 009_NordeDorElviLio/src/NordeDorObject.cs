namespace NordeDor.ElviLio
{
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Windows.Forms;

    // NordeDor namespaces
    using NordeDor.Admin.Common;
    using NordeDor.ElviLio.Graphics;
    using NordeDor.ElviLio.Controls;
    using NordeDor.ElviLio.Client;
    using NordeDor.Common.Security;
    using NordeDor.Common;
    using System.Runtime.Serialization.Formatters.Binary;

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
            OnTaskStatusObject=90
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
