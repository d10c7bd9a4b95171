// Stand-in for Windows Media Player (WMPLib, a COM library with no package), as a plain playback
// device: it opens the file named by URL, keeps the play state and a position that runs on a
// clock while playing, and reports the length of WAV and MP3 files. It makes no sound.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;

namespace WMPLib
{
    public enum WMPPlayState
    {
        wmppsUndefined = 0, wmppsStopped = 1, wmppsPaused = 2, wmppsPlaying = 3, wmppsScanForward = 4,
        wmppsScanReverse = 5, wmppsBuffering = 6, wmppsWaiting = 7, wmppsMediaEnded = 8,
        wmppsTransitioning = 9, wmppsReady = 10, wmppsReconnecting = 11
    }

    public interface IWMPMedia { double duration { get; } }

    public interface IWMPControls
    {
        void play();
        void pause();
        void stop();
        double currentPosition { get; set; }
        IWMPMedia currentItem { get; }
    }

    public interface IWMPErrorItem { int errorCode { get; } string errorDescription { get; } }

    public interface IWMPError
    {
        int errorCount { get; }
        IWMPErrorItem this[int dwIndex] { get; }
        void clearErrorQueue();
    }

    public interface WindowsMediaPlayer
    {
        string URL { get; set; }
        IWMPControls controls { get; }
        WMPPlayState playState { get; }
        IWMPError Error { get; }
    }

    public class WindowsMediaPlayerClass : WindowsMediaPlayer, IWMPControls, IWMPMedia, IWMPError
    {
        // The player's "cannot open the file" code.
        const int FileNotFound = unchecked((int)0xC00D1197);

        class ErrorItem : IWMPErrorItem
        {
            public int errorCode { get; set; }
            public string errorDescription { get; set; }
        }

        readonly List<ErrorItem> errors = new List<ErrorItem>();
        readonly Stopwatch clock = new Stopwatch();
        double startPosition, length;
        string url = string.Empty;

        public WMPPlayState playState { get; private set; } = WMPPlayState.wmppsUndefined;
        public IWMPControls controls { get { return this; } }
        public IWMPError Error { get { return this; } }
        public IWMPMedia currentItem { get { return this; } }
        public double duration { get { return length; } }

        /// <summary>Opening a file starts playing it, as the player does by default.</summary>
        public string URL
        {
            get { return url; }
            set
            {
                url = value ?? string.Empty;
                clock.Reset();
                startPosition = 0;
                length = 0;
                if (!File.Exists(url))
                {
                    errors.Add(new ErrorItem { errorCode = FileNotFound, errorDescription = "Cannot find the file " + url });
                    playState = WMPPlayState.wmppsUndefined;
                    return;
                }
                length = MediaLength(url);
                play();
            }
        }

        public double currentPosition
        {
            get { return Math.Min(length, startPosition + clock.Elapsed.TotalSeconds); }
            set
            {
                startPosition = Math.Max(0, Math.Min(value, length));
                if (clock.IsRunning) clock.Restart(); else clock.Reset();
            }
        }

        public void play()
        {
            if (length > 0 && currentPosition >= length) currentPosition = 0;
            clock.Start();
            playState = WMPPlayState.wmppsPlaying;
        }

        public void pause()
        {
            startPosition = currentPosition;
            clock.Reset();
            playState = WMPPlayState.wmppsPaused;
        }

        public void stop()
        {
            clock.Reset();
            startPosition = 0;
            playState = WMPPlayState.wmppsStopped;
        }

        public int errorCount { get { return errors.Count; } }
        public IWMPErrorItem this[int dwIndex] { get { return errors[dwIndex]; } }
        public void clearErrorQueue() { errors.Clear(); }

        /// <summary>Seconds of audio: from the WAV header, else from the first MP3 frame's bit rate.</summary>
        static double MediaLength(string path)
        {
            byte[] data = File.ReadAllBytes(path);
            if (data.Length > 44 && data[0] == 'R' && data[1] == 'I' && data[2] == 'F' && data[3] == 'F')
            {
                int byteRate = BitConverter.ToInt32(data, 28);
                for (int i = 12; i + 8 <= data.Length; i += 8 + BitConverter.ToInt32(data, i + 4))
                    if (data[i] == 'd' && data[i + 1] == 'a' && data[i + 2] == 't' && data[i + 3] == 'a')
                        return byteRate > 0 ? BitConverter.ToInt32(data, i + 4) / (double)byteRate : 0;
                return 0;
            }
            int start = 0;
            if (data.Length > 10 && data[0] == 'I' && data[1] == 'D' && data[2] == '3')
                start = 10 + ((data[6] & 0x7F) << 21 | (data[7] & 0x7F) << 14 | (data[8] & 0x7F) << 7 | (data[9] & 0x7F));
            int[] mpeg1Layer3 = { 0, 32, 40, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 0 };
            int[] mpeg2Layer3 = { 0, 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160, 0 };
            for (int i = start; i + 4 <= data.Length; i++)
            {
                if (data[i] != 0xFF || (data[i + 1] & 0xE0) != 0xE0) continue;
                bool mpeg1 = (data[i + 1] & 0x18) == 0x18;
                int kbps = (mpeg1 ? mpeg1Layer3 : mpeg2Layer3)[data[i + 2] >> 4];
                if (kbps > 0) return (data.Length - i) * 8.0 / (kbps * 1000.0);
            }
            return 0;
        }
    }
}
