using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Injects synthetic keyboard input, and the teacher's remote-control input, through
    /// SendInput; each method throws when no input event was inserted.
    /// </summary>
    public class KeySender
    {
        [DllImport("user32.dll", SetLastError = true)]
        private static extern uint SendInput(uint numberOfInputs, INPUT[] inputs, int sizeOfInputStructure);

        /// <summary>
        /// Down then up in one SendInput call so the pair is not interleaved with other input.
        /// </summary>
        public static void SendKeyPress(KeyCode keyCode)
        {
            INPUT inputDown = new INPUT()
            {
                Type = (uint)InputType.Keyboard,
                Data = new MOUSEKEYBDHARDWAREINPUT()
                {
                    Keyboard = new KEYBDINPUT()
                    {
                        Vk = (ushort)keyCode,
                        Scan = 0,
                        Flags = 0,
                        Time = 0,
                        ExtraInfo = IntPtr.Zero,
                    }
                }
            };

            INPUT inputUp = new INPUT()
            {
                Type = (uint)InputType.Keyboard,
                Data = new MOUSEKEYBDHARDWAREINPUT()
                {
                    Keyboard = new KEYBDINPUT()
                    {
                        Vk = (ushort)keyCode,
                        Scan = 0,
                        Flags = (uint)(KeyEvent.KeyUp),
                        Time = 0,
                        ExtraInfo = IntPtr.Zero,
                    }
                }
            };

            INPUT[] inputs = new INPUT[] { inputDown, inputUp };
            // The struct size must match the native INPUT layout or SendInput rejects the call and
            // returns zero.
            int result = (int)SendInput(2, inputs, Marshal.SizeOf(typeof(INPUT)));
            if (result == 0)
                throw new Exception();
        }

        /// <summary>
        /// Leaves the key held until SendKeyUp is sent for the same code.
        /// </summary>
        public static void SendKeyDown(KeyCode keyCode)
        {
            INPUT inputDown = new INPUT()
            {
                Type = (uint)InputType.Keyboard,
                Data = new MOUSEKEYBDHARDWAREINPUT()
                {
                    Keyboard = new KEYBDINPUT()
                    {
                        Vk = (ushort)keyCode,
                        Scan = 0,
                        Flags = 0,
                        Time = 0,
                        ExtraInfo = IntPtr.Zero,
                    }
                }
            };

            INPUT[] inputs = new INPUT[] { inputDown };
            int result = (int)SendInput(1, inputs, Marshal.SizeOf(typeof(INPUT)));
            if (result == 0)
                throw new Exception();
        }

        /// <summary>
        /// Releases a key pressed with SendKeyDown.
        /// </summary>
        public static void SendKeyUp(KeyCode keyCode)
        {
            INPUT inputUp = new INPUT()
            {
                Type = (uint)InputType.Keyboard,
                Data = new MOUSEKEYBDHARDWAREINPUT()
                {
                    Keyboard = new KEYBDINPUT()
                    {
                        Vk = (ushort)keyCode,
                        Scan = 0,
                        Flags = (uint)(KeyEvent.KeyUp),
                        Time = 0,
                        ExtraInfo = IntPtr.Zero,
                    }
                }
            };

            INPUT[] inputs = new INPUT[] { inputUp };
            int result = (int)SendInput(1, inputs, Marshal.SizeOf(typeof(INPUT)));
            if (result == 0)
                throw new Exception();
        }

        /// <summary>
        /// The teacher's remote-control input (RS_RC_INPUT): its mouse and key events as the view
        /// window built them, in their order, in one SendInput call.
        /// </summary>
        public static void SendInputs(List<NordeDor.Interop.RCINPUT> packet)
        {
            INPUT[] inputs = new INPUT[packet.Count];
            for (int i = 0; i < packet.Count; i++)
            {
                NordeDor.Interop.RCINPUT rc = packet[i];
                inputs[i].Type = (uint)rc.type;
                if (rc.type == NordeDor.Interop.InputType.keyboard)
                    inputs[i].Data.Keyboard = new KEYBDINPUT() { Vk = rc.k.wVk, Scan = rc.k.wScan, Flags = rc.k.dwFlags, Time = rc.k.time };
                else
                    inputs[i].Data.Mouse = new MOUSEINPUT() { X = rc.m.dx, Y = rc.m.dy, MouseData = (uint)rc.m.mouseData, Flags = rc.m.dwFlags, Time = rc.m.time };
            }
            int result = (int)SendInput((uint)inputs.Length, inputs, Marshal.SizeOf(typeof(INPUT)));
            if (result == 0)
                throw new Exception();
        }

    }
}
