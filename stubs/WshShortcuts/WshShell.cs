// Stand-in for the Windows Script Host object model (IWshRuntimeLibrary, a COM library with no
// package): the shell's CreateShortcut and the shortcut object. A shortcut is a Windows shell
// link (.lnk, the MS-SHLLINK format); Save writes one and CreateShortcut reads an existing one back.
using System;
using System.IO;
using System.Text;

namespace IWshRuntimeLibrary
{
    public interface IWshShell_Class
    {
        /// <summary>A shortcut object for pathLink, loaded from the file when it exists.</summary>
        object CreateShortcut(string pathLink);
    }

    public class IWshShell_ClassClass : IWshShell_Class
    {
        public object CreateShortcut(string pathLink)
        {
            var shortcut = new IWshShortcut_ClassClass(pathLink);
            if (File.Exists(pathLink)) shortcut.Load();
            return shortcut;
        }
    }

    public interface IWshShortcut_Class
    {
        string FullName { get; }
        string TargetPath { get; set; }
        string Arguments { get; set; }
        string WorkingDirectory { get; set; }
        string Description { get; set; }
        void Save();
    }

    public class IWshShortcut_ClassClass : IWshShortcut_Class
    {
        const uint HasLinkTargetIDList = 0x1, HasLinkInfo = 0x2, HasName = 0x4, HasRelativePath = 0x8,
            HasWorkingDir = 0x10, HasArguments = 0x20, HasIconLocation = 0x40, IsUnicode = 0x80;
        static readonly Guid LinkClsid = new Guid("00021401-0000-0000-C000-000000000046");

        public IWshShortcut_ClassClass(string fullName) { FullName = fullName; }

        public string FullName { get; private set; }
        public string TargetPath { get; set; } = string.Empty;
        public string Arguments { get; set; } = string.Empty;
        public string WorkingDirectory { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;

        /// <summary>Writes the link: header, link info with the target as local base path, strings.</summary>
        public void Save()
        {
            uint flags = HasLinkInfo | IsUnicode;
            if (Description.Length > 0) flags |= HasName;
            if (WorkingDirectory.Length > 0) flags |= HasWorkingDir;
            if (Arguments.Length > 0) flags |= HasArguments;
            using (var w = new BinaryWriter(File.Create(FullName), Encoding.Unicode))
            {
                w.Write(0x4C); w.Write(LinkClsid.ToByteArray()); w.Write(flags);
                w.Write(0); w.Write(0L); w.Write(0L); w.Write(0L); // attributes, times
                w.Write(0); w.Write(0); w.Write(1); w.Write((short)0); w.Write((short)0); w.Write(0); w.Write(0);

                byte[] ansi = Encoding.Default.GetBytes(TargetPath + "\0");
                byte[] uni = Encoding.Unicode.GetBytes(TargetPath + "\0");
                byte[] volume = { 0x11, 0, 0, 0, 3, 0, 0, 0, 0, 0, 0, 0, 0x10, 0, 0, 0, 0 }; // fixed drive, empty label
                int header = 0x24, volumeOffset = header, baseOffset = volumeOffset + volume.Length;
                int suffixOffset = baseOffset + ansi.Length, uniOffset = suffixOffset + 1, uniSuffixOffset = uniOffset + uni.Length;
                w.Write(uniSuffixOffset + 2); w.Write(header); w.Write(1);
                w.Write(volumeOffset); w.Write(baseOffset); w.Write(0); w.Write(suffixOffset);
                w.Write(uniOffset); w.Write(uniSuffixOffset);
                w.Write(volume); w.Write(ansi); w.Write((byte)0); w.Write(uni); w.Write((short)0);

                foreach (string s in new[] { Description, WorkingDirectory, Arguments })
                    if (s.Length > 0) { w.Write((ushort)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
                w.Write(0); // terminal block
            }
        }

        /// <summary>Reads the target (link info, else the relative path) and the strings back.</summary>
        internal void Load()
        {
            using (var r = new BinaryReader(File.OpenRead(FullName)))
            {
                if (r.ReadInt32() != 0x4C) throw new InvalidDataException("Not a shell link: " + FullName);
                r.ReadBytes(16);
                uint flags = r.ReadUInt32();
                r.ReadBytes(0x4C - 24);
                if ((flags & HasLinkTargetIDList) != 0) r.ReadBytes(r.ReadUInt16());
                if ((flags & HasLinkInfo) != 0)
                {
                    long start = r.BaseStream.Position;
                    byte[] info = r.ReadBytes(r.ReadInt32() - 4);
                    int headerSize = BitConverter.ToInt32(info, 0);
                    int baseOffset = BitConverter.ToInt32(info, 12) - 4;
                    int uniOffset = headerSize >= 0x24 ? BitConverter.ToInt32(info, 24) - 4 : -4;
                    if (uniOffset >= 0) TargetPath = ReadZ(info, uniOffset, Encoding.Unicode, 2);
                    else if ((BitConverter.ToInt32(info, 4) & 1) != 0) TargetPath = ReadZ(info, baseOffset, Encoding.Default, 1);
                }
                Encoding enc = (flags & IsUnicode) != 0 ? Encoding.Unicode : Encoding.Default;
                int width = (flags & IsUnicode) != 0 ? 2 : 1;
                Func<string> next = () => enc.GetString(r.ReadBytes(r.ReadUInt16() * width));
                if ((flags & HasName) != 0) Description = next();
                if ((flags & HasRelativePath) != 0)
                {
                    string rel = next();
                    if (TargetPath.Length == 0) TargetPath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(FullName)), rel));
                }
                if ((flags & HasWorkingDir) != 0) WorkingDirectory = next();
                if ((flags & HasArguments) != 0) Arguments = next();
            }
        }

        static string ReadZ(byte[] data, int offset, Encoding enc, int width)
        {
            int end = offset;
            while (end + width <= data.Length && (data[end] != 0 || (width == 2 && data[end + 1] != 0))) end += width;
            return enc.GetString(data, offset, end - offset);
        }
    }
}
