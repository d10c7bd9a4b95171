using System;
using System.IO;
using System.Text;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Reads the target of a Windows shortcut (.lnk) file from its shell link format.
    /// </summary>
    public static class ShortcutFollower
    {
        private const int HasLinkTargetIDList = 0x1, HasLinkInfo = 0x2, HasName = 0x4, HasRelativePath = 0x8, IsUnicode = 0x80;

        /// <summary>
        /// The path the shortcut points to, or an empty string when the file is no shortcut or
        /// names no path.
        /// </summary>
        public static string ResolveShortcut(string lnkPath)
        {
            try
            {
                byte[] b = File.ReadAllBytes(lnkPath);
                if (b.Length < 0x4C || BitConverter.ToInt32(b, 0) != 0x4C)
                    return string.Empty;
                int flags = BitConverter.ToInt32(b, 0x14);
                int pos = 0x4C;
                if ((flags & HasLinkTargetIDList) != 0)
                    pos += 2 + BitConverter.ToUInt16(b, pos);
                if ((flags & HasLinkInfo) != 0)
                {
                    int info = pos;
                    int infoFlags = BitConverter.ToInt32(b, info + 8);
                    string suffix = ReadAnsi(b, info + BitConverter.ToInt32(b, info + 24));
                    if ((infoFlags & 1) != 0)
                        return ReadAnsi(b, info + BitConverter.ToInt32(b, info + 16)) + suffix;
                    if ((infoFlags & 2) != 0)
                    {
                        int net = info + BitConverter.ToInt32(b, info + 20);
                        return Path.Combine(ReadAnsi(b, net + BitConverter.ToInt32(b, net + 8)), suffix);
                    }
                    pos += BitConverter.ToInt32(b, info);
                }
                bool unicode = (flags & IsUnicode) != 0;
                if ((flags & HasName) != 0)
                    pos += 2 + BitConverter.ToUInt16(b, pos) * (unicode ? 2 : 1);
                if ((flags & HasRelativePath) != 0)
                {
                    int count = BitConverter.ToUInt16(b, pos);
                    string relative = unicode ? Encoding.Unicode.GetString(b, pos + 2, count * 2) : Encoding.Default.GetString(b, pos + 2, count);
                    return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(lnkPath)), relative));
                }
            }
            catch (ArgumentException)
            {
            }
            catch (IOException)
            {
            }
            return string.Empty;
        }

        private static string ReadAnsi(byte[] b, int start)
        {
            int end = Array.IndexOf(b, (byte)0, start);
            return Encoding.Default.GetString(b, start, (end < 0 ? b.Length : end) - start);
        }
    }
}
