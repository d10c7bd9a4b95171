namespace NordeDor.ElviLio.Enums
{
    public enum AnimationType
    {
        Appear, TextAppear,
        // Other names: the whole object at once, or paragraph by paragraph (PowerPoint's on-click
        // paragraph steps and whole-object steps).
        AllAtOnce = Appear, AppearByObject = Appear, ONACTION = Appear,
        ByParagraph = TextAppear, AppearByParagraph = TextAppear, Paragraph = TextAppear, PageView = TextAppear, ONCLICK = TextAppear
    }

    /// <summary>
    /// State of autosaved data: none recoverable, all retrieved, all autosaved, or a mix.
    /// </summary>
    public enum AutoSaveState { NoRecoverable, AllRetrieve, AllAutosave, Mixture }

    public enum BrowserFlag
    {
        Moderator, ParticipantWithBrowsing, ParticipantWithoutBrowsing,
        // Other names: what an embedded browser may do (open windows, navigate).
        dkBrowserFlag_FireFox = Moderator, Allow = Moderator, Display = ParticipantWithBrowsing, @true = ParticipantWithBrowsing,
        DoNotAllow = ParticipantWithoutBrowsing, BrowserLocked = ParticipantWithoutBrowsing, @false = ParticipantWithoutBrowsing
    }

    public enum BrowserPos
    {
        FullScreen,
        TopHalf,
        BottomHalf,
        LeftHalf,
        RightHalf,
        TopLeft,
        TopRight,
        BottomRight,
        BottomLeft,
        Center,
        // Other names: the letters the inbox maps a browser's place to, and the split names.
        F = FullScreen, B = TopHalf, D = BottomHalf, C = LeftHalf, E = RightHalf,
        H = TopLeft, I = TopRight, J = BottomRight, K = BottomLeft, G = Center,
        Full = FullScreen, Left = LeftHalf, Right = RightHalf, UpperLeftSplit = TopLeft, FullRight = TopRight,
        LeftSplit = BottomLeft, RightSplit = BottomRight, Middle = Center
    }

    public enum CUserType
    {
        Participant, Moderator,
        INSTRUCTOR = Moderator,
        // Other names the client uses: a participant, a teacher or moderator (a full-communication
        // receiving notebook is the moderator's), the owner of a notebook opened outside a session,
        // and the default before the signed-on user's type is known.
        Student = Participant, ctStudent = Participant, GUEST = Participant, QuickUser = Participant,
        Teacher = Moderator, utTeacher = Moderator, TYPE_MODERATOR = Moderator, USER_MODERATOR = Moderator,
        CUserType_MODERATOR_ID = Moderator, FullCommunication = Moderator, Administrator = Moderator, ctStandAlone = Moderator
    }

    /// <summary>
    /// Whether contents are public, private, or a mix of both.
    /// </summary>
    public enum ContentsColor
    {
        isPublic, isPrivate, isMix,
        /// <summary>A text box whose contents have no colour of their own.</summary>
        Transparent,
        // The colours private text is shown in.
        Private = isPrivate, PrivateInk = isPrivate, Purple = isPrivate, Red = isPrivate
    }

    public enum DUserType
    {
        Student, Faculty, Admin,
        Participant = Student, Instructor = Faculty
    }

    public enum ListStyle { None, Bulleted, Numbered }

    public enum MonitorChatState { ParticipantClosed, ParticipantToAll, ParticipantToModerator, ParticipantDisabled }

    public enum MoveDirection { Left, Up, Right, Down }

    public enum ObjectUserType
    {
        Participant, Moderator, Background,
        /// <summary>An object that belongs to no user, such as a time stamp.</summary>
        Anonymous,
        /// <summary>No user type chosen yet.</summary>
        NONE = -1,
        Instructor = Moderator, Tutor = Moderator, Students = Participant, Individual = Participant,
        // The client's names: a participant given shared control draws as the moderator does.
        Student = Participant, Private = Participant, Teacher = Moderator, Shared = Moderator, FullCommunication = Moderator
    }

    /// <summary>
    /// Whether a user is in control.
    /// </summary>
    public enum RoleType
    {
        NotInControl, InControl,
        // The session user list's RoleTypeID: teachers are always in control, a participant row
        // is checked while in control.
        Teacher = InControl, Participant = InControl
    }
}
