using System;
using System.IO;
using System.Text;
using NordeDor.Common;

namespace NordeDor.Monitor.Util
{
    public class MonitorAudioHelpers
    {
        /// <summary>
        /// Returns the common application data path with a NordeDor subfolder and trailing
        /// backslash, or an empty string on failure.
        /// </summary>
        private static string getCommonAppPath()
        {
            try
            {
                // gets path to common application data directory.
                string commAppDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

                // appends NordeDor folder to path.
                commAppDir = commAppDir + "\\NordeDor\\";
                return commAppDir;
            }
            catch (Exception e)
            {
                writeLog("Error getting common app path. " + e.Message);
                writeException(e);
            }
            return string.Empty;
        }

        /// <summary>
        /// Returns the PID from the first line of the pidlist file, or 0 when the file is missing,
        /// empty or unreadable.
        /// </summary>
        public static int GetAudioPid()
        {
            int pid = 0;
            string lpid;
            string commonPath;
            StreamReader sr = null;
            try
            {
                // get pid of audio raiser
                lpid = string.Empty;
                commonPath = getCommonAppPath();

                // read from pidfile
                if (File.Exists(commonPath + "pidlist"))
                {
                    try
                    {
                        // open file that stores the audio PID.
                        sr = new StreamReader(commonPath + "pidlist", Encoding.Default);

                        // read the PID that was written to the file.
                        lpid = sr.ReadLine();

                        // check if the file was empty and then convert to int.
                        if (lpid.Trim() != string.Empty)
                        {
                            // Non-numeric text throws here and is logged, leaving pid at 0.
                            pid = Convert.ToInt32(lpid);
                        }
                    }
                    catch (Exception e)
                    {
                        writeLog("Error retrieving auido PID. " + e.Message);
                        writeException(e);
                    }
                    finally
                    {
                        // close file.
                        if (sr != null)
                            sr.Close();
                    }
                }
            }
            catch (Exception e)
            {
                writeLog(e.Message);
                writeException(e);
            }

            return pid;
        }

        private static void writeLog(string msg)
        {
            Log.WriteFormatted("PROG BLOCKER", msg);
        }

        private static void writeException(Exception e)
        {
            Log.WriteFormatted("PROG BLOCKER EXCEPTION", e.GetType().ToString());
            Log.WriteException(e);
        }
    }
}
