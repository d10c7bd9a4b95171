using System.Windows.Forms;

namespace NordeDor.Demonstration
{
    public interface IDemonstrationBase
    {
        /// <summary>
        /// Implementations may ignore any of these arguments, since their meaning is left to each.
        /// </summary>
        bool SetCapture(int a, int b, int c, int d, int e);
        bool ReleaseCapture();
        /// <summary>
        /// True means the refs now hold the changed area.
        /// </summary>
        bool GetRectBounds(ref int top, ref int left, ref int bottom, ref int right);
        bool DisplayIsUpdated(int top, int left, int bottom, int right);
    }
}
