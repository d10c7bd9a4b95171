using System;
using System.IO;
using NordeDor.Audio;
using Xunit;

namespace NordeDor.Tests.Audio
{
    /// <summary>
    /// Lesson recording on a machine without a capture device (this Linux build machine): the
    /// device list is empty and a recording start fails with AudioCapture's own code.
    /// </summary>
    public class AudioCaptureTests
    {
        [Fact]
        public void RecordingDevices_WithoutCaptureDevice_IsEmpty()
        {
            Assert.Empty(AudioCapture.RecordingDevices());
        }

        [Fact]
        public void Start_WithoutCaptureDevice_ReturnsFailureAndWritesNoFile()
        {
            string oldTemp = Environment.GetEnvironmentVariable("TEMP");
            string temp = Path.Combine(Path.GetTempPath(), "audio" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("TEMP", temp);
            try
            {
                Guid id = Guid.NewGuid();
                AudioCapture capture = new AudioCapture(id);
                Assert.True(capture.Success);

                Assert.Equal(900000317, capture.Start("Microphone"));
                Assert.True(capture.error);
                Assert.EndsWith(id + ".wma", capture.FileName);
                Assert.False(File.Exists(capture.FileName));
                capture.Stop();
            }
            finally
            {
                Environment.SetEnvironmentVariable("TEMP", oldTemp);
                foreach (string dir in new[] { temp, temp + "\\NordeDor\\Audio\\" })
                    if (Directory.Exists(dir)) Directory.Delete(dir, true);
            }
        }
    }
}
