/*
 * Carries a pair of integer bounds as the UB and LB attributes of a GPPM element, and every
 * constructor tags it with the GroupPanelManagement type. The parameterless constructor leaves
 * both bounds at 0, and Copy returns a shallow clone.
 */
using NordeDor.Common;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [XmlRoot(ElementName = "GPPM")]
    public class GroupPanelManagement : CommandsObject
    {
        private int _upperBound;
        private int _lowerBound;

        [XmlAttribute(AttributeName = "UB")]
        public int upperBound
        {
            get { return _upperBound; }
            set { _upperBound = value; }
        }

        [XmlAttribute(AttributeName = "LB")]
        public int lowerBound
        {
            get { return _lowerBound; }
            set { _lowerBound = value; }
        }

        public GroupPanelManagement()
        {
            MyType = NordeDorType.GroupPanelManagement;
            _lowerBound = 0;
            _upperBound = 0;
        }

        /// <summary>
        /// Takes the lower bound first, the reverse of the attribute order; nothing checks that lb
        /// is at most ub.
        /// </summary>
        public GroupPanelManagement(int lb, int ub)
        {
            MyType = NordeDorType.GroupPanelManagement;
            _lowerBound = lb;
            _upperBound = ub;
        }

        public override CommandsObject Copy()
        {
            return (GroupPanelManagement)this.MemberwiseClone();
        }
    }
}
