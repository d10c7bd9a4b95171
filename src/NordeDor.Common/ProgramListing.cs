using System;
using System.Drawing;
using System.IO;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// One program in a blocking plan's exception list. Programs are matched by internal name
    /// (the file version's InternalName, or the file name), ignoring case, so a listing made from
    /// a running process equals the one chosen by the teacher.
    /// </summary>
    [Serializable]
    [XmlRoot("PROG")]
    public class ProgramListing
    {
        string m_InternalName = string.Empty;
        string m_Title = string.Empty;

        [XmlAttribute("INAME")]
        public string progInternalName
        {
            get { return m_InternalName; }
            set { m_InternalName = value ?? string.Empty; }
        }

        [XmlAttribute("TITLE")]
        public string progTitle
        {
            get { return m_Title; }
            set { m_Title = value ?? string.Empty; }
        }

        /// <summary>
        /// Same as progInternalName.
        /// </summary>
        [XmlIgnore]
        public string InternalName
        {
            get { return progInternalName; }
            set { progInternalName = value; }
        }

        /// <summary>
        /// Same as progTitle.
        /// </summary>
        [XmlIgnore]
        public string Title
        {
            get { return progTitle; }
            set { progTitle = value; }
        }

        /// <summary>
        /// The program's icon as image file bytes (see ProgramBlockPolicy.getIconBytes); null when
        /// there is none.
        /// </summary>
        [XmlElement("ICON")]
        public byte[] Icon { get; set; }

        /// <summary>
        /// Store (universal) apps: set when the listing came from a Store app window.
        /// </summary>
        [XmlAttribute("UAPP")]
        public bool isUniversalApp { get; set; }

        [XmlAttribute("PKG")]
        public string packageFullName { get; set; }

        /// <summary>
        /// The Store app's content window; only meaningful on the machine that made the listing.
        /// </summary>
        [XmlIgnore]
        public IntPtr ChildWindowHandle { get; set; }

        /// <summary>
        /// The icon as a bitmap, or the blank default icon when the listing has none.
        /// </summary>
        public Bitmap getIconAsBitmap()
        {
            byte[] bytes = (Icon != null && Icon.Length > 0) ? Icon : Convert.FromBase64String(ProgramBlockPolicy.strIconDefault);
            // GDI+ keeps reading a Bitmap's stream after construction, so the stream stays open
            // with the Bitmap.
            return new Bitmap(new MemoryStream(bytes));
        }

        public override bool Equals(object obj)
        {
            ProgramListing other = obj as ProgramListing;
            return other != null && string.Equals(progInternalName, other.progInternalName, StringComparison.OrdinalIgnoreCase);
        }

        public override int GetHashCode()
        {
            return progInternalName.ToLowerInvariant().GetHashCode();
        }

        public override string ToString()
        {
            return progTitle;
        }
    }
}
