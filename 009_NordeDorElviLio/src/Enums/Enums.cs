namespace NordeDor.ElviLio.Enums
{
    public enum AnimationType { Appear, TextAppear }

    /// <summary>
    /// State of autosaved data: none recoverable, all retrieved, all autosaved, or a mix.
    /// </summary>
    public enum AutoSaveState { NoRecoverable, AllRetrieve, AllAutosave, Mixture }

    public enum BrowserFlag { Moderator, ParticipantWithBrowsing, ParticipantWithoutBrowsing }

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
        Center
    }

    public enum CUserType { Participant, Moderator }

    /// <summary>
    /// Whether contents are public, private, or a mix of both.
    /// </summary>
    public enum ContentsColor { isPublic, isPrivate, isMix }

    public enum DUserType
    {
        Student, Faculty, Admin,
        Participant = Student, Instructor = Faculty
    }

    public enum ListStyle { None, Bulleted, Numbered }

    public enum MonitorChatState { ParticipantClosed, ParticipantToAll, ParticipantToModerator, ParticipantDisabled }

    public enum MoveDirection { Left, Up, Right, Down }

    public enum ObjectUserType { Participant, Moderator, Background }

    /// <summary>
    /// Whether a user is in control.
    /// </summary>
    public enum RoleType { NotInControl, InControl }
}
