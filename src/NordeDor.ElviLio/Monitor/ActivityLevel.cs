/*
 * Plain data object whose four string properties become attributes of a
 * PARTICIPANTACTIVITYLEVELDEVICE root element under XmlSerializer.
 */
using System;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Monitor
{
    [Serializable, XmlRoot("PARTICIPANTACTIVITYLEVELDEVICE")]
    public class ActivityLevel
    {
        #region properties

        [XmlAttribute("LOCALIZEDNAME")]
        public string LocalizedName { get; set; }

        [XmlAttribute("INTERNALNAME")]
        public string InternalName { get; set; }

        [XmlAttribute("URL")]
        public string URL { get; set; }

        /// <summary>
        /// The attribute is TITLE, not the property name WindowTitle.
        /// </summary>
        [XmlAttribute("TITLE")]
        public string WindowTitle { get; set; }

        #endregion
    }
}
