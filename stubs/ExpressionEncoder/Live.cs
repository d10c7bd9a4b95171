// Stand-in for Microsoft Expression Encoder: the live job that records its active device source to its file archive
// formats. There is no WMA encoder here: the file holds the profile's PCM (rate, bits, channels) in a WAVE container.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Microsoft.Expression.Encoder.Devices;
using Microsoft.Expression.Encoder.Profiles;
using NAudio.Wave;

namespace Microsoft.Expression.Encoder.Live
{
    public class FileArchivePublishFormat
    {
        public string OutputFileName { get; set; }
    }

    /// <summary>One audio device added to a job; 16-bit input is scaled by the mix level, and its last peak is the volume.</summary>
    public class LiveDeviceSource
    {
        int mixLevel = 100;
        double volume;

        internal LiveDeviceSource(EncoderDevice audioDevice) { Device = audioDevice; }

        internal EncoderDevice Device { get; }

        public void SetAudioInputMixLevel(int input, int level) { mixLevel = level; }

        /// <summary>Peak of the last captured buffer, 0 to 1.</summary>
        public double GetAudioInputVolume() => volume;

        internal void Mix(byte[] buffer, int count)
        {
            int peak = 0;
            for (int i = 0; i + 1 < count; i += 2)
            {
                int s = BitConverter.ToInt16(buffer, i) * mixLevel / 100;
                buffer[i] = (byte)s;
                buffer[i + 1] = (byte)(s >> 8);
                peak = Math.Max(peak, Math.Abs(s));
            }
            volume = peak / 32768.0;
        }
    }

    public class LiveJob : IDisposable
    {
        readonly List<WaveFileWriter> writers = new List<WaveFileWriter>();
        LiveDeviceSource active;
        WaveInEvent waveIn;

        public OutputFormat OutputFormat { get; } = new OutputFormat();
        public Collection<FileArchivePublishFormat> PublishFormats { get; } = new Collection<FileArchivePublishFormat>();
        /// <summary>While set, silence is recorded in place of the input.</summary>
        public bool MuteAudioOutput { get; set; }
        public bool IsCapturing => waveIn != null;

        public LiveDeviceSource AddDeviceSource(EncoderDevice videoDevice, EncoderDevice audioDevice) => new LiveDeviceSource(audioDevice);

        public void ActivateSource(LiveDeviceSource source) { active = source; }

        public void StartEncoding()
        {
            if (active == null)
                throw new InvalidOperationException("No source is active.");
            var profile = OutputFormat.AudioProfile ?? new WmaAudioProfile();
            var format = new WaveFormat(profile.SamplesPerSecond, profile.BitsPerSample, profile.Channels);
            foreach (var publish in PublishFormats)
                writers.Add(new WaveFileWriter(publish.OutputFileName, format));
            waveIn = new WaveInEvent { DeviceNumber = active.Device.Number, WaveFormat = format };
            waveIn.DataAvailable += (s, e) => Write(e.Buffer, e.BytesRecorded, format.BitsPerSample);
            waveIn.RecordingStopped += (s, e) => ((IDisposable)s).Dispose();
            waveIn.StartRecording();
        }

        void Write(byte[] buffer, int count, int bits)
        {
            lock (writers)
            {
                if (MuteAudioOutput)
                    Array.Clear(buffer, 0, count);
                else if (bits == 16)
                    active.Mix(buffer, count);
                foreach (var w in writers)
                    w.Write(buffer, 0, count);
            }
        }

        /// <summary>Stops the device and closes the files, so they are complete when this returns.</summary>
        public void StopEncoding()
        {
            if (waveIn == null)
                return;
            waveIn.StopRecording();
            waveIn = null;
            lock (writers)
            {
                foreach (var w in writers)
                    w.Dispose();
                writers.Clear();
            }
        }

        public void Dispose() => StopEncoding();
    }
}
