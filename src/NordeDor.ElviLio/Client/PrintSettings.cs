using System;
using NordeDor.Common;
using System.Xml.Serialization;
using System.IO;

using NordeDor.ElviLio;
using NordeDor.ElviLio.Controls;

namespace NordeDor.ElviLio.Client
{
    /// <summary>
    /// User print preferences stored as XML attributes in a file under the user's application data
    /// folder.
    /// </summary>
    [Serializable]
    public class PrintSettings: NordeDorObject
    {
        private int m_imageAlign;
        private bool m_spanPages;
        private bool m_runNordeDor = true;
        private string m_path = string.Empty;

        [XmlAttribute(AttributeName="IALIGN")]
        public int imageAlign
        {
            get { return m_imageAlign; }
            set { m_imageAlign = value; }
        }

        [XmlAttribute(AttributeName="SPAN")]
        public bool spanPages
        {
            get { return m_spanPages; }
            set { m_spanPages = value; }
        }

        [XmlAttribute(AttributeName = "RUN")]
        public bool runNordeDor
        {

            get {
                // Reports false whenever the ClientLocation registry value is empty, whatever was
                // stored. A file saved on such a machine therefore records RUN as false.
                if (HTTPRegistry.GetRegEntString("ClientLocation", @"SOFTWARE\NordeDor\") == "")
                {
                    return false;
                }
                else
                {
                    return m_runNordeDor; 
                }
                 
            
            }
            set { m_runNordeDor = value; }
        }

        public PrintSettings()
        {
        }

        public PrintSettings(ref string thePath)
        {
            try
            {
                //try and load the settings from the specified path.                
                PrintSettings ps = (PrintSettings)NordeDorObject.Load(new NordeDorLoadArgs { Type=(NordeDorArgType.SDLoadFile), Data=(thePath), theType=(typeof(PrintSettings)) });
                
                // A null result keeps the defaults, with runNordeDor true. m_path is still set so
                // that a later save goes to thePath.
                if (ps != null)
                {//if successful update settings.
                    imageAlign = ps.imageAlign;
                    runNordeDor = ps.runNordeDor;
                    spanPages = ps.spanPages;
                }

                // If Load throws, m_path is set in the catch so that a later save still goes to
                // thePath.
                m_path = thePath;
            }
            catch (Exception e)
            {//if fail.  dump exception
                Log.WriteException(e);
                m_path = thePath;
            }
        }

        public PrintSettings(int l_alignImages, bool l_spanPages, bool l_runNordeDor)
        {
            imageAlign = l_alignImages;
            spanPages = l_spanPages;
            runNordeDor = l_runNordeDor;
            // This constructor always targets the fixed file printSettings.dat, whatever path was
            // used before.
            m_path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\NordeDor\\printSettings.dat";

        }

        //save the settings to disk.
        public Boolean saveSettings()
        {
            //create a settings folder if it doesnt exist.
            String settingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\NordeDor\\";
            
            try
            {
                // Only the default NordeDor folder is created. A custom m_path elsewhere relies on
                // its folder already existing.
                if (!Directory.Exists(settingsPath))
                {
                    Directory.CreateDirectory(settingsPath);
                }
                NordeDorSerializeArgs outArgs = new NordeDorSerializeArgs();
                outArgs.Type = NordeDorArgType.SerializeFile;
                outArgs.Data = m_path;
                Serialize(outArgs);

                return true;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return false;
            }

        }

    }
}
