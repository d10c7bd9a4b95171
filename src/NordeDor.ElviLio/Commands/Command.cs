namespace NordeDor.ElviLio.Commands
{
    using System.IO.Compression;
    using System.IO.Pipes;
    using System.Windows.Forms;

    using NordeDor.Common;
    using NordeDor.ElviLio.Client;

    using DScrollType = NordeDor.ElviLio.Client.DScrollType;
    using NordeDor.ElviLio.Controls;


   public delegate void AddedEventHandler();

    /// <summary>
    /// Defines whether the command is a start, stop command,
    /// or request to start/stop
    /// </summary>    

    public enum CmdType : byte
    {
        Start, Stop, RequestToStart, Resize,
        // The names the session demonstration uses (a participant is asked to start broadcasting
        // with RequestToStart).
        CmdStart = Start, DemoMode = Start, CI_START_DEMO_MODE = Start, CmdStop = Stop, EndDemoMode = Stop,
        CI_END_DEMO_MODE = Stop, Request2StartDemoMode = RequestToStart, CI_START_RECEIVING_NODE = RequestToStart,
        ResizeDemoMode = Resize
    }

    /// <summary>
    /// Byte-sized send scopes: all, moderators, a target, or no send.
    /// </summary>
    public enum SCode : byte
    {
        All, Mods, Target, NoSend,
        // Other names of the same codes: chat type choices (None is the "disabled" entry,
        // Coordinators the monitor's "chat off" entry) and the codes of status lines, which are
        // never sent.
        ToAll = All, Moderator = Mods, ToModerator = Mods, Participant = Target, None = Target,
        StatusMessage = NoSend, Coordinators = NoSend
    }
    /// <summary>
    /// Byte-sized kinds of update.
    /// </summary>
    public enum UpdateType : byte
    {
        AvailableStatuses, JoiningClass, LeavingClass, UserUpdate, ModClear,OnTask,
        // The class status view reads the available-status update under this name.
        ClassStatus = AvailableStatuses,
        /// <summary>A participant's update that goes to the whole session.</summary>
        GENERIC,
        // The client's names: the status list sent to participants, the moderator clearing
        // statuses (participants are asked for a new one), a participant joining late.
        SetStatusList = AvailableStatuses, sxhangInClass = ModClear, RequestUpdate = ModClear, JOINLATE = JoiningClass
    }

    /// <summary>
    /// Byte-sized answer kinds.
    /// </summary>
    public enum AnsType : byte
    {
        Request, Response, Push,
        // The client's names: the moderator retrieving panels, a participant's answer to it, a
        // panel a participant submits on its own.
        RETRIEVEPANEL = Request, Submit = Response, Incentive = Push, Submission = Push, SUBMITPANEL = Push
    }
}
