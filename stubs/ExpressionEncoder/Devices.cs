// Stand-in for Microsoft Expression Encoder: the capture devices of this machine, found through NAudio's waveIn.
using System;
using System.Collections.ObjectModel;
using NAudio.Wave;

namespace Microsoft.Expression.Encoder.Devices
{
    public enum EncoderDeviceType { Audio }

    public enum EncoderDeviceCategory { Capture }

    /// <summary>One capture device: its name and its waveIn device number.</summary>
    public class EncoderDevice
    {
        internal EncoderDevice(string name, int number)
        {
            Name = name;
            Number = number;
        }

        public string Name { get; }
        public EncoderDeviceCategory Category => EncoderDeviceCategory.Capture;
        internal int Number { get; }
    }

    public static class EncoderDevices
    {
        /// <summary>The machine's waveIn devices; empty where there is none, or no winmm at all (not Windows).</summary>
        public static Collection<EncoderDevice> FindDevices(EncoderDeviceType type)
        {
            var devices = new Collection<EncoderDevice>();
            try
            {
                for (int n = 0; n < WaveInEvent.DeviceCount; n++)
                    devices.Add(new EncoderDevice(WaveInEvent.GetCapabilities(n).ProductName, n));
            }
            catch (DllNotFoundException) { }
            return devices;
        }
    }
}
