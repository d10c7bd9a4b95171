using System;
using System.Linq;

// Audio capturing and management. Does not perform any audio processing.
using System.ComponentModel;
using System.Collections.Generic;

using System.IO;

// encoding API
using Microsoft.Expression.Encoder;

// Encoder devices.
using Microsoft.Expression.Encoder.Devices;

// Live job.
using Microsoft.Expression.Encoder.Live;

// Profile for encoder.
using Microsoft.Expression.Encoder.Profiles;

namespace NordeDor.Audio
{
    /// <summary>
    /// Wraps one LiveJob that records a single capture device to a mono WMA file named after
    /// AudioID. Failures are logged and recorded in Success/ex instead of being thrown, except
    /// where noted.
    /// </summary>
    public class AudioCapture
    {
        // This class handles all audio capturing and media management. Does not perform any audio processing.

        // for audio file output.
        private string m_fileName;
        private string tempDir;	// temp dir for writing .wma file

        // Unique ID created for the incoming audio file.
        private Guid m_UniqueID;
        //for error checking
        private bool m_failed;
        private Exception m_exception;
        //used instead of the non-static version m_exception for constructors. Will overwrite if an error occurs.
        private static Exception m_sharedException = null;
        private LiveJob audioJob;
        private LiveDeviceSource deviceSource;

        private WmaAudioProfile audioProfile;
        public bool error;

        
        /// <summary>
        /// 8 kbps constant rate for 8000 Hz, 16-bit mono source audio, so one minute of speech is
        /// about 60 KB.
        /// </summary>
        private readonly int AUDIO_BITRATE = 8; /// bitrate of live encoded stream  8kbps
        private readonly int BITS_PER_SAMPLE = 16; // bits per sample of real audio
        private readonly int SAMPLES_PER_SECOND = 8000; // samples per second of real audio

        /// <summary>
        /// Leaves audioJob null; Start creates the job on first use, but Mute throws until then.
        /// </summary>
        public AudioCapture() { } //dont remove
        /// <summary>
        /// AudioID is set before the job exists because the output file name is built from it when
        /// Start runs.
        /// </summary>
        public AudioCapture(Guid audio_id)
        {
            AudioID = audio_id;
            TryCreateAudioJob();
        }

        public Guid AudioID
        {
            get { return m_UniqueID; }
            set { m_UniqueID = value; }
        }

        public string FileName
        {
            get { return m_fileName; }
        }

        public bool Success
        {
            get { return !m_failed; }
        }

        public bool Mute
        {
            // Throws NullReferenceException when no job exists, either before Start or after Stop.
            get { return audioJob.MuteAudioOutput; }
            set { audioJob.MuteAudioOutput = value; }
        }

        public Exception ex
        {
            get { return m_exception; }
        }

        #region Audio Device Controls

        /// <summary>
        /// Returns a collection (list) of recording device names.
        /// </summary>
        public static List<string> RecordingDevices()
        {
            List<string> all_devices = new List<string>();

            try
            {
                var devices = AudioDevices();

                foreach (EncoderDevice dev in devices)
                {
                    if (dev.Category == EncoderDeviceCategory.Capture) // only check out the recording ones
                    {
                        all_devices.Add(dev.Name);
                    }
                }
            }
            catch (Exception e)
            {
                // The static field is shared by every instance, so only the most recent failure is
                // kept.
                m_sharedException = e;
                Common.Log.WriteException(e);
            }
            return all_devices;
        }

        public double myVolume
        {
            get
            {
                // deviceSource is only set once a device is attached in Start; before that, volume
                // reads as 0.
                if (deviceSource != null)
                {
                    return deviceSource.GetAudioInputVolume();
                }
                else
                {
                    return 0;
                }
            }
        }

        private static System.Collections.ObjectModel.Collection<EncoderDevice> AudioDevices()
        {
            // Returns capture and playback audio devices alike; RecordingDevices filters by
            // category.
            System.Collections.ObjectModel.Collection<EncoderDevice> devices = EncoderDevices.FindDevices(EncoderDeviceType.Audio);
            return devices;
        }
        #endregion

        #region audio job controls

        private void TryCreateAudioJob()
        {
            try
            {
                audioJob = new LiveJob();
                audioProfile = new WmaAudioProfile
                {
                    Codec = AudioCodec.Wma,
                    Bitrate = new ConstantBitrate(AUDIO_BITRATE),
                    BitsPerSample = BITS_PER_SAMPLE,
                    Channels = 1,
                    SamplesPerSecond = SAMPLES_PER_SECOND
                };

                audioJob.OutputFormat.AudioProfile = audioProfile;
            }
            catch (Exception e)
            {
                m_failed = true;
                m_exception = e;
                Common.Log.WriteException(e);
            }
        }

        private void startUpCode(string  selecteAudioDevice)
        {
            // This function obtains the device to use and sets up the API and encoders for capturing.
            try
            {
                // The path assumes TEMP is set; if it is missing, the folder ends up relative to
                // the current directory.
                tempDir = Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\Audio\\";

                if (!Directory.Exists(tempDir))
                {
                    Directory.CreateDirectory(tempDir);
                }

                // The same AudioID always maps to the same file, so recording twice with one ID
                // reuses that name.
                m_fileName = tempDir + m_UniqueID.ToString() + ".wma";

                // Try to get a device that is selected
                EncoderDevice selectedDevice = null;
                var devices = AudioDevices();

                try
                {
                    // First() throws when no name matches; the empty catch turns that into null so
                    // the fallback below runs.
                    selectedDevice = devices.Where( x => x.Name == selecteAudioDevice ).First();
                }
                catch { }

                // otherwise select the first one 
                if (selectedDevice == null && devices.Any(x => x.Category == EncoderDeviceCategory.Capture))
                {
                    // The fallback is the first capture device in the list.
                    selectedDevice = devices.First(x => x.Category == EncoderDeviceCategory.Capture);
                    selecteAudioDevice = selectedDevice.Name;
                }

                // have an audio device. Use it!
                if (selectedDevice != null )
                {
                    error = false;
                    deviceSource = audioJob.AddDeviceSource(null, selectedDevice);
                    // Sets the mix level of input 0 to 100.
                    deviceSource.SetAudioInputMixLevel(0, 100);
                    audioJob.ActivateSource(deviceSource);
                }
                else
                {
                    // This flag is public and stays set until a later Start finds a device.
                    error = true;
                }

                // add an output file only when an audio device is available

                if (!error)
                { 
                    var fileFormat = new FileArchivePublishFormat
                    {
                        OutputFileName = m_fileName
                    };
                    audioJob.PublishFormats.Add(fileFormat);
                }
            }
            catch (Exception e)
            {
                m_failed = true;
                m_exception = e;
                Common.Log.WriteException(e);
            }
        }

        /// <summary>
        /// A failure inside startUpCode is swallowed there, so this can still return 0; check
        /// Success as well.
        /// </summary>
        public int Start(string selectedAudioDevice)
        {
            // Return 0 if successful, 900000xxx if failure.
            int retValue = 0;

            try
            {
                // Recreates the job after Stop has disposed and cleared it, so one instance can
                // record more than once.
                if( audioJob == null ) { TryCreateAudioJob(); }
                startUpCode( selectedAudioDevice );

                //start Capture
                audioJob.StartEncoding();    
            }
            catch (Exception e)
            {
                Common.Log.WriteException(e);
                // The only failure code; it covers any exception thrown by setup or by
                // StartEncoding.
                retValue = 900000317;
            }
            return retValue;
        }

        public void Stop()
        {
            // Encoding is stopped only when the job is capturing; the job is disposed either way.
            if (audioJob != null)
            {
                if (audioJob.IsCapturing) { audioJob.StopEncoding(); }
                audioJob.Dispose();

                audioJob = null;
            }
            deviceSource = null;
        }
        #endregion
    }
}
