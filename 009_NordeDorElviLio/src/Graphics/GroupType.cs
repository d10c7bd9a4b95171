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
        Start = StartGroup, End = StopGroup
    }
}
