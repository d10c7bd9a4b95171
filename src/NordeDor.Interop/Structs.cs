using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace NordeDor.Interop
{
    /// <summary>
    /// Windows RECT: edges in left, top, right, bottom order.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct RECT
    {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }

    /// <summary>
    /// Windows SIZE.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct SIZE
    {
        public int cx;
        public int cy;
    }

    /// <summary>
    /// Kind of input an RCINPUT carries (the INPUT_MOUSE, INPUT_KEYBOARD, INPUT_HARDWARE values).
    /// </summary>
    public enum InputType : uint
    {
        mouse = 0,
        keyboard = 1,
        hardware = 2
    }

    /// <summary>
    /// Windows MOUSEINPUT. mouseData is signed because it also carries negative wheel deltas.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential)]
    public struct MOUSEINPUT
    {
        public int dx;
        public int dy;
        public int mouseData;
        public uint dwFlags;
        public uint time;
        // Always zero from the sender; not part of the XML sent to the student.
        [XmlIgnore]
        public IntPtr dwExtraInfo;
    }

    /// <summary>
    /// Windows KEYBDINPUT.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential)]
    public struct KEYBDINPUT
    {
        public ushort wVk;
        public ushort wScan;
        public uint dwFlags;
        public uint time;
        [XmlIgnore]
        public IntPtr dwExtraInfo;
    }

    /// <summary>
    /// One remote-control input event sent from the teacher to a student PC: a mouse or a
    /// keyboard event, chosen by type.
    /// </summary>
    [Serializable]
    public struct RCINPUT
    {
        public InputType type;
        public MOUSEINPUT m;
        public KEYBDINPUT k;
    }

    /// <summary>
    /// Windows WINDOWINFO; cbSize must be set before GetWindowInfo.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct WINDOWINFO
    {
        public uint cbSize;
        public RECT rcWindow;
        public RECT rcClient;
        public uint dwStyle;
        public uint dwExStyle;
        public uint dwWindowStatus;
        public uint cxWindowBorders;
        public uint cyWindowBorders;
        public ushort atomWindowType;
        public ushort wCreatorVersion;
    }

    /// <summary>
    /// Windows WAVEFORMATEX for PCM.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 2)]
    public struct WAVEFORMATEX
    {
        public ushort wFormatTag;
        public ushort nChannels;
        public uint nSamplesPerSec;
        public uint nAvgBytesPerSec;
        public ushort nBlockAlign;
        public ushort wBitsPerSample;
        public ushort cbSize;

        public WAVEFORMATEX(int rate, int bits, int channels)
        {
            wFormatTag = 1; // WAVE_FORMAT_PCM
            nChannels = (ushort)channels;
            nSamplesPerSec = (uint)rate;
            wBitsPerSample = (ushort)bits;
            nBlockAlign = (ushort)(channels * bits / 8);
            nAvgBytesPerSec = (uint)(nBlockAlign * rate);
            cbSize = 0;
        }
    }

    /// <summary>
    /// Windows WAVEINCAPS (wide form).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    public struct WAVEINCAPS
    {
        public ushort wMid;
        public ushort wPid;
        public uint vDriverVersion;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string szPname;
        public uint dwFormats;
        public ushort wChannels;
        public ushort wReserved1;
    }
}
