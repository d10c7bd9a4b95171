using NordeDor.Common;
using NordeDor.Interop;
using System.Runtime.InteropServices;

namespace NordeDor.Demonstration
{
    /// <summary>
    /// Captures through a native helper chosen at construction; the bitness flag must match the
    /// running process or the DLL will fail to load on first call.
    /// </summary>
    public class Win8DemonstationBase : IDemonstrationBase
    {
        IModernApi api = null;

        public Win8DemonstationBase(bool use64)
        {
            if (use64)
            {
                api = new ModernHooks64API();
            }
            else
            {
                api = new ModernHooksAPI();
            }

            // Note the log text has no space before the DLL name, so it reads e.g. "Loaded
            // x64NordeDorWin8ViewScreen".
            Log.WriteFormatted("Win8DemonstrationBase", "Loaded " + (use64 ? "x64" : "x86") + "NordeDorWin8ViewScreen");
        }

        bool m_isHooked = false;
        /// <summary>
        /// Only the first argument is named and none of the five are used; repeated calls while
        /// hooked skip Init and just report true.
        /// </summary>
        public bool SetCapture(int single_out, int unused1 = 0, int unused2 = 0, int unused3 = 0, int unused4 = 0)
        {
            // Start up the duplication manager if we haven't already
            if (!m_isHooked)
            {
                // A failed Init leaves m_isHooked false, so the next SetCapture tries Init again.
                m_isHooked = api.Init();
            }

            return m_isHooked;
        }

        /// <summary>
        /// Always returns false and clears the hooked flag, so a later SetCapture calls Init again.
        /// </summary>
        public bool ReleaseCapture()
        {
            bool bIsUsed = true;
            api.ReleaseDuplicationManager();
            m_isHooked = false;
            bIsUsed = false;

            return bIsUsed;
        }

        /// <summary>
        /// Outputs are written only when a frame has an update; on false the caller's values stay
        /// as they were.
        /// </summary>
        public bool GetRectBounds(ref int top, ref int left, ref int bottom, ref int right)
        {
            int moveRectCt = 0;
            int dirtyRectCt = 0;

            RECT moveRect = new RECT();
            RECT dirtyRect = new RECT();

            // Only one move and one dirty rectangle are passed in, and the counts are ignored.
            bool hasUpdate = api.GetUpdateFrame(ref moveRectCt, ref dirtyRectCt, ref moveRect, ref dirtyRect);

            if (hasUpdate)
            {
                // use DirectX dirtyRect
                top = dirtyRect.Top;
                left = dirtyRect.Left;
                bottom = dirtyRect.Bottom;
                right = dirtyRect.Right;
            }

            return hasUpdate;
        }

        /// <summary>
        /// Always reports true whatever the bounds.
        /// </summary>
        public bool DisplayIsUpdated(int top, int left, int bottom, int right)
        {
            // Just return success for this method
            return true;
        }
    }

    /// <summary>
    /// Used as a wrapper for the x86 version of NordeDorWin8ViewScreen
    /// </summary>
    internal class ModernHooksAPI : IModernApi
    {
        /// <summary>
        /// Cdecl must match the native export; a wrong convention can corrupt the stack on return.
        /// </summary>
        [DllImport("NordeDorWin8ViewScreen.dll", EntryPoint = "Init", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern bool init();
        [DllImport("NordeDorWin8ViewScreen.dll", EntryPoint = "GetUpdateFrame", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern bool getUpdateFrame(ref int moveRectCt, ref int dirtyRectCt, ref RECT moveRect, ref RECT dirtyRect);
        [DllImport("NordeDorWin8ViewScreen.dll", EntryPoint = "ReleaseDuplicationManager", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern void releaseDuplicationManager();

        public bool Init()
        {
            return init();
        }

        public bool GetUpdateFrame(ref int moveRectCt, ref int dirtyRectCt, ref RECT moveRect, ref RECT dirtyRect)
        {
            return getUpdateFrame(ref moveRectCt, ref dirtyRectCt, ref moveRect, ref dirtyRect);
        }

        public void ReleaseDuplicationManager()
        {
            releaseDuplicationManager();
        }
    }

    /// <summary>
    /// Used as a wrapper for the x64 version of NordeDorWin8ViewScreen
    /// </summary>
    internal class ModernHooks64API : IModernApi
    {
        /// <summary>
        /// Same entry points as the x86 wrapper, loaded from the 64-bit DLL so a 64-bit process can
        /// use it.
        /// </summary>
        [DllImport("NordeDorWin8ViewScreen64.dll", EntryPoint = "Init", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern bool init();
        [DllImport("NordeDorWin8ViewScreen64.dll", EntryPoint = "GetUpdateFrame", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern bool getUpdateFrame(ref int moveRectCt, ref int dirtyRectCt, ref RECT moveRect, ref RECT dirtyRect);
        [DllImport("NordeDorWin8ViewScreen64.dll", EntryPoint = "ReleaseDuplicationManager", ExactSpelling = true, CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
        public static extern void releaseDuplicationManager();

        public bool Init()
        {
            return init();
        }

        public bool GetUpdateFrame(ref int moveRectCt, ref int dirtyRectCt, ref RECT moveRect, ref RECT dirtyRect)
        {
            return getUpdateFrame(ref moveRectCt, ref dirtyRectCt, ref moveRect, ref dirtyRect);
        }

        public void ReleaseDuplicationManager()
        {
            releaseDuplicationManager();
        }

    }
}
