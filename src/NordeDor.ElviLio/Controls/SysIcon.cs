using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// The Windows shell's system image lists: attaches them to a ListView and finds the index of
    /// a file's or folder's icon in them. Where the shell is missing (not Windows) nothing is
    /// attached and every index is -1, which shows no icon.
    /// </summary>
    public static class SysIcon
    {
        [Flags]
        public enum SHGSI : uint
        {
            SHGSI_ICONLOCATION = 0,
            SHGSI_ICON = 0x100,
            SHGSI_SYSICONINDEX = 0x4000,
            SHGSI_LARGEICON = 0x0,
            SHGSI_SMALLICON = 0x1
        }

        public enum SHSTOCKICONID : uint
        {
            SIID_FOLDER = 3
        }

        private const uint SHGFI_DISPLAYNAME = 0x200, SHGFI_SYSICONINDEX = 0x4000, SHGFI_SMALLICON = 0x1,
            SHGFI_LARGEICON = 0x0, SHGFI_OPENICON = 0x2, SHGFI_USEFILEATTRIBUTES = 0x10;
        private const int LVM_SETIMAGELIST = 0x1003, LVSIL_NORMAL = 0, LVSIL_SMALL = 1;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
            public string szDisplayName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
            public string szTypeName;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct SHSTOCKICONINFO
        {
            public uint cbSize;
            public IntPtr hIcon;
            public int iSysIconIndex;
            public int iIcon;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
            public string szPath;
        }

        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        private static extern IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, uint uFlags);

        [DllImport("shell32.dll")]
        private static extern int SHGetStockIconInfo(SHSTOCKICONID siid, SHGSI uFlags, ref SHSTOCKICONINFO psii);

        [DllImport("user32.dll")]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        public static void AssignSmallSystemImageList(ListView lv)
        {
            AssignImageList(lv, SHGFI_SMALLICON, LVSIL_SMALL);
        }

        public static void AssignLargeSystemImageList(ListView lv)
        {
            AssignImageList(lv, SHGFI_LARGEICON, LVSIL_NORMAL);
        }

        public static int GetSmallSystemImageIndex(string path, uint attributes, bool open, bool useFileAttributes, out string displayName)
        {
            return GetIndex(path, attributes, SHGFI_SMALLICON, open, useFileAttributes, out displayName);
        }

        public static int GetLargeSystemImageIndex(string path, uint attributes, bool open, bool useFileAttributes, out string displayName)
        {
            return GetIndex(path, attributes, SHGFI_LARGEICON, open, useFileAttributes, out displayName);
        }

        /// <summary>
        /// The system image index of a stock icon (flags SHGSI_SYSICONINDEX, optionally small).
        /// </summary>
        public static int GetStockSystemIcon(SHSTOCKICONID id, SHGSI flags)
        {
            try
            {
                SHSTOCKICONINFO info = new SHSTOCKICONINFO();
                info.cbSize = (uint)Marshal.SizeOf(typeof(SHSTOCKICONINFO));
                return SHGetStockIconInfo(id, flags, ref info) == 0 ? info.iSysIconIndex : -1;
            }
            catch (DllNotFoundException)
            {
                return -1;
            }
            catch (EntryPointNotFoundException)
            {
                return -1;
            }
        }

        private static int GetIndex(string path, uint attributes, uint sizeFlag, bool open, bool useFileAttributes, out string displayName)
        {
            displayName = string.Empty;
            try
            {
                SHFILEINFO info = new SHFILEINFO();
                uint flags = SHGFI_SYSICONINDEX | SHGFI_DISPLAYNAME | sizeFlag | (open ? SHGFI_OPENICON : 0) | (useFileAttributes ? SHGFI_USEFILEATTRIBUTES : 0);
                if (SHGetFileInfo(path, attributes, ref info, (uint)Marshal.SizeOf(info), flags) == IntPtr.Zero)
                    return -1;
                displayName = info.szDisplayName;
                return info.iIcon;
            }
            catch (DllNotFoundException)
            {
                return -1;
            }
            catch (EntryPointNotFoundException)
            {
                return -1;
            }
        }

        private static void AssignImageList(ListView lv, uint sizeFlag, int which)
        {
            try
            {
                SHFILEINFO info = new SHFILEINFO();
                IntPtr list = SHGetFileInfo("C:\\", 0, ref info, (uint)Marshal.SizeOf(info), SHGFI_SYSICONINDEX | sizeFlag);
                if (list != IntPtr.Zero)
                    SendMessage(lv.Handle, LVM_SETIMAGELIST, (IntPtr)which, list);
            }
            catch (DllNotFoundException)
            {
            }
            catch (EntryPointNotFoundException)
            {
            }
        }
    }
}
