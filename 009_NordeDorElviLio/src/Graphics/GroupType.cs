namespace NordeDor.ElviLio.Graphics
{
    /// <summary>
    /// GroupType defines if two tags surround a group of points,
    /// or if the group of points is all in one line
    /// </summary>

    public enum GroupType : byte { StartGroup = 1, StopGroup = 2}
}
