/*
 * Carries an audio-start flag, a Guid and a session string as attributes of an ASTART element. The
 * Guid is kept in m_UniqueID and reaches XML only through the UID string property. Its getter
 * returns null for the compared literal, so the attribute is left out, and its setter parses the
 * text back into a Guid on load.
 */
using System;
using NordeDor.Common;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [XmlRoot(ElementName = "ASTART")]
    public class StartAudio : CommandsObject
    {
        private Boolean m_audioStart;
        private Guid m_UniqueID = new Guid();
        private string m_intoSessionString;

        [XmlAttribute(AttributeName = "AS")]
        public Boolean Started
        {
            get { return m_audioStart; }
            set { m_audioStart = value; }
        }

        [XmlIgnore]
        public Guid UniqueID
        {
            get { return m_UniqueID; }
            set { m_UniqueID = value; }
        }

        [XmlAttribute(AttributeName = "SSS")]
        public string intoSessionString
        {
            get { return m_intoSessionString; }
            set { m_intoSessionString = value; }
        }

        public StartAudio()
        {

            MyType = NordeDorType.StartAudio;
        }

        public StartAudio(Boolean started, Guid aID)
        {

            MyType = NordeDorType.StartAudio;
            m_UniqueID = aID;
            m_audioStart = started;
        }

        [XmlAttribute(AttributeName = "UID")]
        public string UID
        {
            get
            {
                // Returning null keeps UID out of the XML; any other id is written in the
                // hyphenated form of Guid.ToString.
                if (m_UniqueID != new Guid("{00000000-0000-0000-0000-000000000000}"))
                    return m_UniqueID.ToString();
                else
                    return null;
            }
            // new Guid throws FormatException on malformed text and ArgumentNullException on null.
            set { m_UniqueID = new Guid(value); }
        }

        /// <summary>
        /// function required due to how the Serializer works,
        /// Serializer doesn't know about inherited types, so create a new item and send it back
        /// </summary>
        /// <returns></returns>
        public override CommandsObject Copy()
        {
            return (StartAudio)this.MemberwiseClone();
        }
    }
}
