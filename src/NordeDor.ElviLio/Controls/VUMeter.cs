/*
 * Drives an eight-bar level meter from live audio input. Start finds a capture device by name and
 * opens a WaveInRecorder that hands each filled buffer to DataArrived. DataArrived copies the
 * native samples, gets the peak magnitude from Process and queues changeValue on the UI thread
 * with BeginInvoke. changeValue sets every bar to the unlit color, then lights bars in steps of
 * 4096. Stop blanks the meter and disposes the recorder, and Start calls it before opening a new
 * one.
 */
namespace NordeDor.ElviLio.Controls
{
    using System;
    using System.Windows.Forms;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using NordeDor.Interop;
    using NordeDor.Common;

    public partial class VUMeter : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Lit bar color; INACTIVECOLOR is the same green the designer gives every label.
        /// </summary>
        private Color ACTIVECOLOR = Color.Lime;
        private Color INACTIVECOLOR = Color.Green;
        private int _audioSamplesPerSecond = 22100;
        /// <summary>
        /// Doubled when passed to the recorder, so each capture buffer is 16384 bytes.
        /// </summary>
        private int _audioFrameSize = 8192;
        private byte _audioBitsPerSample = 16;
        private byte _audioChannels = 1;
        private WaveInRecorder _recorder = null;
        /// <summary>
        /// Reused across callbacks and only reallocated when a larger block arrives.
        /// </summary>
        private byte[] _recorderBuffer = null;

        public VUMeter()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Wrapper method which start's VUmeter.
        /// </summary>
        /// <param name="device">recording device to go through mic bar.</param>
        public void Start(String device)
        { 
            // Capture only runs in a 32-bit process; in a 64-bit process Start does nothing.
            if (IntPtr.Size == 4 )
            {
                WAVEINCAPS pwic = new WAVEINCAPS();

                uint cbwic = (uint)Marshal.SizeOf(pwic);

                int numDevs = NordeDor.Interop.Win32.waveInGetNumDevs();
                int devId = 0;
                // Setting i to numDevs ends the loop at the first name match; if no name matches,
                // devId stays 0 and the first device is used.
                for (int i = 0; i < numDevs; i++)
                {
                    NordeDor.Interop.Win32.waveInGetDevCaps(new IntPtr(i), ref pwic, cbwic);
                    if (pwic.szPname == device)
                    {
                        devId = i;
                        i = numDevs;
                    }
                }

                // log whether audio device was found
                if (NordeDor.Interop.Win32.waveInGetNumDevs() == 0)
                {
                    Log.WriteFormatted("Audio VUMeter Error", " There are no audio devices available\r\n");
                    return;
                }

                // Disposes any earlier recorder first, so two recorders never feed the same meter.
                Stop();
                try
                {
                    NordeDor.Interop.WAVEFORMATEX format = new NordeDor.Interop.WAVEFORMATEX(
                        _audioSamplesPerSecond,
                        _audioBitsPerSample,
                        _audioChannels);

                    // Three buffers of 16384 bytes, with DataArrived as the callback for each
                    // filled one.
                    _recorder = new WaveInRecorder(
                        devId,
                        format,
                        _audioFrameSize * 2,
                        3,
                        new BufferDoneEventHandler(DataArrived));
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
            }
        }

        /// <summary>
        /// Passes a peak level to the method that changes the color of the VUmeter labels.
        /// </summary>
        /// <param name="value">peak sample level.</param>
        private delegate void delChangeValue(int value);
        /// <summary>
        /// Stop, changes value to 0 in turn nulling the '_recorder'.
        /// </summary>
        public void Stop()
        {
            changeValue(0);
            if (_recorder != null)
            {
                try
                {
                    _recorder.Dispose();
                }
                finally
                {
                    // The finally clears the field even if Dispose throws, so a later Start does
                    // not reuse a broken recorder.
                    _recorder = null;
                }
            }
        }

        private void changeValue(int value)
        {
            // The cast to Label holds because all eight children added by the designer are Labels.
            foreach (Label c in this.Controls)
            {
                c.BackColor = INACTIVECOLOR; 
            }

            int divNumber = 4096;
            // Peaks under 100 count as silence, so low noise does not light the first bar.
            if (value < 100)
            {
                value = 0;
            }
            if (value > 0)
            {
                pb1.BackColor = ACTIVECOLOR; 
            }
            // Bar n+1 lights when the peak exceeds 4096 × n; a peak of 9000 passes 0, 4096 and
            // 8192, so pb1 to pb3 light.
            if (value > (divNumber))
            {
                pb2.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 2))
            {
                pb3.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 3))
            {
                pb4.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 4))
            {
                pb5.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 5))
            {
                pb6.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 6))
            {
                pb7.BackColor = ACTIVECOLOR; 
            }
            if (value > (divNumber * 7))
            {
                pb8.BackColor = ACTIVECOLOR; 
            }
        }

        private void DataArrived(IntPtr data, int size)
        {
            try
            {
                // When a smaller block arrives, the old buffer is kept and its tail is zeroed, so
                // stale samples cannot raise the peak.
                if (_recorderBuffer == null || _recorderBuffer.Length < size)
                    _recorderBuffer = new byte[size];

                if (_recorderBuffer != null)
                {
                    Marshal.Copy(data, _recorderBuffer, 0, size);
                    Array.Clear(_recorderBuffer, size, _recorderBuffer.Length - size);
                    int m = 0;

                    Process(ref _recorderBuffer, ref m);

                    delChangeValue del = new delChangeValue(changeValue);
                    try
                    {
                        // BeginInvoke queues the label update on the control's thread without
                        // blocking the audio callback.
                        BeginInvoke(del, m);
                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted("ERROR", "Logging this issue Just In Case");
                        Log.WriteException(e);
                        MessageBox.Show(NordeDor.ElviLio.Properties.Resources.VolumeMeterFail);
                        _recorder.Dispose();
                    }

                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }


        /// <summary>
        /// Reads the buffer as 16-bit samples and raises max to the largest absolute value. Callers
        /// must pass max as 0. For example, the samples -300 and 1200 give 1200.
        /// </summary>
        private void Process(ref byte[] wave, ref int max)
        {
            double[] xn = new double[wave.Length / 2];
            int j = 0;
            int maxTemp = 0;
            for (int i = 0; i < wave.Length; i += 2)
            {
                xn[j] = (double)System.BitConverter.ToInt16(wave, i);
                maxTemp = Math.Abs((int)xn[j]);
                if (maxTemp > Math.Abs(max))
                    max = maxTemp;
                j++;
            }
        }
    }
}
