using NordeDor.Interop;

/// <summary>
/// Interface for windows 8 hook APIs. 32bit and 64bit wrappers DllImport methods from C++
/// </summary>
namespace NordeDor.Demonstration
{
    /// <summary>
    /// Both wrappers forward each call to the DLL matching their bitness.
    /// </summary>
    internal interface IModernApi
    {
        bool Init();
        /// <summary>
        /// The counts and rectangles are passed by ref and filled in by the native call.
        /// </summary>
        bool GetUpdateFrame(ref int moveRectCt, ref int dirtyRectCt, ref RECT moveRect, ref RECT dirtyRect);
        void ReleaseDuplicationManager();
    }
}
