namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// A screen region in pixels; null where there is nothing to cover.
    /// </summary>
    public class Rect
    {
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
    }
}
