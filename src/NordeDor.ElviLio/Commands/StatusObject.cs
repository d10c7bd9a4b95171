/*
 * Describes one status with a colour, name, weight and letter, written as the SC, SW, SL and SN
 * attributes of a STAT element. The colour is held as a System.Drawing.Color but crosses the XML
 * boundary as a known-colour name. Text and ToString both return the name.
 */
using System.Security;
using System.Xml;
using System.Xml.Serialization;
using System.Drawing;

namespace NordeDor.ElviLio.Commands
{
	[XmlRoot(ElementName="STAT")]
    public class StatusObject : CommandsObject
    {
        public StatusObject()
        {
            MyType = NordeDorType.StatusObject;
        }
        public StatusObject(Color c, string name, int weight, string letter)
        {
            _StatusColor = c;
            _StatusName = name;
            _StatusWeight = weight;
            _StatusLetter = letter;

            MyType = NordeDorType.StatusObject;
        }
        #region Properties
        [XmlAttribute(AttributeName="SC")]
        public string StatusColor
        {
            // Named colours round-trip by name: Color.Red gives "Red" here, and the setter
            // rebuilds it through Color.FromName("Red").
            get{return (_StatusColor.ToKnownColor()).ToString();}
            set{_StatusColor=Color.FromName(value);}
        }
        [XmlAttribute(AttributeName="SW")]
        public int StatusWeight
        {
            get{return _StatusWeight;}
            set{_StatusWeight=value;}
        }
        [XmlAttribute(AttributeName="SL")]
        public string StatusLetter
        {
            get{return _StatusLetter;}
            set{_StatusLetter=value;}
        }
        [XmlAttribute(AttributeName="SN")]
        public string StatusName
        {
            get{return _StatusName;}
            set{_StatusName=value;}
        }
        /// <summary>
        /// This property has no setter, so XmlSerializer skips it and it is never written to the
        /// XML.
        /// </summary>
        public string Text
        {
            get{ return _StatusName; }
        }
        public override string ToString()
        {
            return _StatusName;
        }
        #endregion
        #region Private Members
        private Color _StatusColor;
        private string _StatusName;
        private int _StatusWeight;
        private string _StatusLetter;
        #endregion
	}
}
