namespace NordeDor.ElviLio.Graphics
{
    /// <summary>
    /// GroupType defines if two tags surround a group of points,
    /// or if the group of points is all in one line
    /// </summary>

    public enum GroupType : byte
    {
        StartGroup = 1, StopGroup = 2,
        /// <summary>Bracket the strokes of one dashed line.</summary>
        StartDashed = 3, EndDashed = 4,
        Start = StartGroup, End = StopGroup, groupBegin = StartGroup, groupEnd = StopGroup,
        /// <summary>Objects grouped to be drawn together (replayed at once).</summary>
        Animation = StartGroup,
        /// <summary>A shared control's group number for the whole class (SharedControl.GroupType 0).</summary>
        ClassGroup = 0
    }
}
