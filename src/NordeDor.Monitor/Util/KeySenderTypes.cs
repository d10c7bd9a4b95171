using System;
using System.Runtime.InteropServices;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// SendInput's INPUT: a type and the mouse/keyboard/hardware union, laid out as Windows has it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct INPUT
    {
        public uint Type;
        public MOUSEKEYBDHARDWAREINPUT Data;
    }

    [StructLayout(LayoutKind.Explicit)]
    public struct MOUSEKEYBDHARDWAREINPUT
    {
        // The mouse member is the largest, so it gives the union (and INPUT) its native size.
        [FieldOffset(0)] public MOUSEINPUT Mouse;
        [FieldOffset(0)] public KEYBDINPUT Keyboard;
        [FieldOffset(0)] public HARDWAREINPUT Hardware;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MOUSEINPUT
    {
        public int X;
        public int Y;
        public uint MouseData;
        public uint Flags;
        public uint Time;
        public IntPtr ExtraInfo;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct KEYBDINPUT
    {
        public ushort Vk;
        public ushort Scan;
        public uint Flags;
        public uint Time;
        public IntPtr ExtraInfo;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct HARDWAREINPUT
    {
        public uint Msg;
        public ushort ParamL;
        public ushort ParamH;
    }

    /// <summary>
    /// INPUT.Type values (INPUT_MOUSE, INPUT_KEYBOARD, INPUT_HARDWARE).
    /// </summary>
    public enum InputType : uint
    {
        Mouse = 0,
        Keyboard = 1,
        Hardware = 2
    }

    /// <summary>
    /// KEYBDINPUT.Flags values.
    /// </summary>
    [Flags]
    public enum KeyEvent : uint
    {
        KeyUp = 0x0002
    }

    /// <summary>
    /// Windows virtual-key codes, numbered as Windows numbers them; KeySender sends any value cast
    /// to this type.
    /// </summary>
    public enum KeyCode : ushort
    {
    }
}
