using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Threading;

namespace NordeDor.Interop
{
    /// <summary>
    /// Receives a recorded buffer and the number of bytes in it.
    /// </summary>
    public delegate void BufferDoneEventHandler(IntPtr data, int size);

    /// <summary>
    /// Records from a waveIn device into a ring of buffers. Each filled buffer is handed to the
    /// BufferDone handler on the recorder's thread and then queued again, until Dispose.
    /// </summary>
    public class WaveInRecorder : IDisposable
    {
        private const int CALLBACK_EVENT = 0x50000;
        private const uint WHDR_DONE = 0x1;

        [StructLayout(LayoutKind.Sequential)]
        private struct WAVEHDR
        {
            public IntPtr lpData;
            public uint dwBufferLength;
            public uint dwBytesRecorded;
            public IntPtr dwUser;
            public uint dwFlags;
            public uint dwLoops;
            public IntPtr lpNext;
            public IntPtr reserved;
        }

        [DllImport("winmm.dll")]
        private static extern int waveInOpen(out IntPtr phwi, int uDeviceID, ref WAVEFORMATEX pwfx, IntPtr dwCallback, IntPtr dwInstance, int fdwOpen);
        [DllImport("winmm.dll")]
        private static extern int waveInPrepareHeader(IntPtr hwi, IntPtr pwh, int cbwh);
        [DllImport("winmm.dll")]
        private static extern int waveInUnprepareHeader(IntPtr hwi, IntPtr pwh, int cbwh);
        [DllImport("winmm.dll")]
        private static extern int waveInAddBuffer(IntPtr hwi, IntPtr pwh, int cbwh);
        [DllImport("winmm.dll")]
        private static extern int waveInStart(IntPtr hwi);
        [DllImport("winmm.dll")]
        private static extern int waveInReset(IntPtr hwi);
        [DllImport("winmm.dll")]
        private static extern int waveInClose(IntPtr hwi);

        private static readonly int HeaderSize = Marshal.SizeOf(typeof(WAVEHDR));

        private readonly BufferDoneEventHandler _doneProc;
        private readonly AutoResetEvent _bufferReady = new AutoResetEvent(false);
        private IntPtr _waveIn = IntPtr.Zero;
        private IntPtr[] _headers = new IntPtr[0];
        private Thread _thread;
        private volatile bool _finished;

        public WaveInRecorder(int device, WAVEFORMATEX format, int bufferSize, int bufferCount, BufferDoneEventHandler doneProc)
        {
            _doneProc = doneProc;
            try
            {
                Check(waveInOpen(out _waveIn, device, ref format, _bufferReady.SafeWaitHandle.DangerousGetHandle(), IntPtr.Zero, CALLBACK_EVENT));

                _headers = new IntPtr[bufferCount];
                for (int i = 0; i < bufferCount; i++)
                {
                    WAVEHDR hdr = new WAVEHDR();
                    hdr.lpData = Marshal.AllocHGlobal(bufferSize);
                    hdr.dwBufferLength = (uint)bufferSize;
                    _headers[i] = Marshal.AllocHGlobal(HeaderSize);
                    Marshal.StructureToPtr(hdr, _headers[i], false);
                    Check(waveInPrepareHeader(_waveIn, _headers[i], HeaderSize));
                    Check(waveInAddBuffer(_waveIn, _headers[i], HeaderSize));
                }

                _thread = new Thread(Pump);
                _thread.IsBackground = true;
                _thread.Name = "WaveInRecorder";
                _thread.Start();
                Check(waveInStart(_waveIn));
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        private static void Check(int mmResult)
        {
            if (mmResult != 0)
                throw new Win32Exception(mmResult, "waveIn error " + mmResult);
        }

        private static WAVEHDR Header(IntPtr h)
        {
            return (WAVEHDR)Marshal.PtrToStructure(h, typeof(WAVEHDR));
        }

        /// <summary>
        /// The device returns buffers in the order they were queued, so they are taken in turn.
        /// </summary>
        private void Pump()
        {
            int next = 0;
            while (!_finished)
            {
                _bufferReady.WaitOne();
                while (!_finished)
                {
                    WAVEHDR hdr = Header(_headers[next]);
                    if ((hdr.dwFlags & WHDR_DONE) == 0)
                        break;
                    if (_doneProc != null)
                        _doneProc(hdr.lpData, (int)hdr.dwBytesRecorded);
                    // The handler may have disposed the recorder.
                    if (_finished)
                        break;
                    waveInAddBuffer(_waveIn, _headers[next], HeaderSize);
                    next = (next + 1) % _headers.Length;
                }
            }
        }

        public void Dispose()
        {
            if (_finished)
                return;
            _finished = true;
            if (_waveIn != IntPtr.Zero)
                waveInReset(_waveIn);
            _bufferReady.Set();
            if (_thread != null && _thread != Thread.CurrentThread)
                _thread.Join();

            if (_waveIn != IntPtr.Zero)
            {
                // A buffer queued again while stopping is returned by this second reset.
                waveInReset(_waveIn);
            }
            foreach (IntPtr h in _headers)
            {
                if (h == IntPtr.Zero)
                    continue;
                if (_waveIn != IntPtr.Zero)
                    waveInUnprepareHeader(_waveIn, h, HeaderSize);
                Marshal.FreeHGlobal(Header(h).lpData);
                Marshal.FreeHGlobal(h);
            }
            _headers = new IntPtr[0];
            if (_waveIn != IntPtr.Zero)
            {
                waveInClose(_waveIn);
                _waveIn = IntPtr.Zero;
            }
        }
    }
}
