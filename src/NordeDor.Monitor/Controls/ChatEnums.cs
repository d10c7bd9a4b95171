namespace NordeDor.Monitor.Controls
{
    /// <summary>
    /// Who a student may write to, in the order of the chat-type combo's items; All and Moderator
    /// carry the numbers of SCode.All and SCode.Moderator.
    /// </summary>
    public enum ChatType
    {
        All = 0,
        Moderator = 1,
        None = 2,
        ReadOnly = 3
    }

    /// <summary>
    /// Where the chat pane is docked: Bottom, Right and Left give one row of options, Top and
    /// Middle two.
    /// </summary>
    public enum Side
    {
        Bottom = 0,
        Right = 1,
        Left = 2,
        Top = 3,
        Middle = 4
    }
}
