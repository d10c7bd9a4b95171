using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// An application blocking plan. State 1 allows every program except those in exceptionList,
    /// state 2 blocks every program except them; 0 is a blank plan.
    /// </summary>
    [Serializable]
    [XmlRoot("PLAN")]
    public class ProgramBlockPolicy : INAME
    {
        /// <summary>
        /// The icon shown for a program that has none (a blank 16x16 PNG, base64).
        /// </summary>
        public const string strIconDefault = "iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAEklEQVR42mNgGAWjYBSMAggAAAQQAAGvRYgsAAAAAElFTkSuQmCC";

        public ProgramBlockPolicy()
        {
            policyName = string.Empty;
            exceptionList = new ProgramList();
        }

        [XmlAttribute("NAME")]
        public string policyName { get; set; }

        /// <summary>
        /// Same as policyName.
        /// </summary>
        [XmlIgnore]
        public string NAME
        {
            get { return policyName; }
            set { policyName = value; }
        }

        [XmlAttribute("STATE")]
        public int state { get; set; }

        [XmlElement("PROGLIST")]
        public ProgramList exceptionList { get; set; }

        [XmlAttribute("AGD")]
        public bool AdvanceGameDetection { get; set; }

        [XmlAttribute("BMA")]
        public bool BlockModernApps { get; set; }

        /// <summary>
        /// Shared and built-in plans may be viewed but not changed; never stored.
        /// </summary>
        [XmlIgnore]
        public bool ReadOnly { get; set; }

        /// <summary>
        /// A copy with its own exception list.
        /// </summary>
        public ProgramBlockPolicy Copy()
        {
            return new ProgramBlockPolicy
            {
                policyName = policyName,
                state = state,
                exceptionList = exceptionList.Copy(),
                AdvanceGameDetection = AdvanceGameDetection,
                BlockModernApps = BlockModernApps,
                ReadOnly = ReadOnly
            };
        }

        public override string ToString()
        {
            return policyName;
        }

        public static string xmlSerialize(ProgramBlockPolicy policy)
        {
            return PolicyXml.Serialize(policy);
        }

        public static ProgramBlockPolicy xmlDeserialize(string xml)
        {
            return PolicyXml.Deserialize<ProgramBlockPolicy>(xml);
        }

        /// <summary>
        /// The icon Windows shows for the file, as PNG bytes. Throws when the file has none.
        /// </summary>
        public static byte[] getIconBytes(string path)
        {
            using (Icon icon = System.Drawing.Icon.ExtractAssociatedIcon(path))
            using (Bitmap bmp = icon.ToBitmap())
            using (MemoryStream ms = new MemoryStream())
            {
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }
}
