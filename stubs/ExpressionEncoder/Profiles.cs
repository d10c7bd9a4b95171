// Stand-in for Microsoft Expression Encoder: the job's output format and the audio profile that sets the captured format.
using Microsoft.Expression.Encoder.Profiles;

namespace Microsoft.Expression.Encoder
{
    public class OutputFormat
    {
        public WmaAudioProfile AudioProfile { get; set; }
    }
}

namespace Microsoft.Expression.Encoder.Profiles
{
    public enum AudioCodec { Wma }

    /// <summary>Kilobits per second.</summary>
    public class ConstantBitrate
    {
        public ConstantBitrate(int bitrate) { Bitrate = bitrate; }
        public int Bitrate { get; }
    }

    /// <summary>Samples per second, bits per sample and channels are the format the device records in.</summary>
    public class WmaAudioProfile
    {
        public AudioCodec Codec { get; set; }
        public ConstantBitrate Bitrate { get; set; }
        public int BitsPerSample { get; set; } = 16;
        public int Channels { get; set; } = 2;
        public int SamplesPerSecond { get; set; } = 44100;
    }
}
