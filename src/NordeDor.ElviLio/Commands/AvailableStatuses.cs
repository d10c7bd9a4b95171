/*
 * Lists status choices as StatusObject items under XML root AVAILSTAT, in array SLST with STAT
 * items. Passing true to the bool constructor fills the list with three entries; the parameterless
 * constructor leaves it empty for XmlSerializer to fill.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;
using NordeDor.ElviLio.Properties;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "AVAILSTAT")]
    public class AvailableStatuses : CommandsObject
    {
        private List<StatusObject> _Statuses = new List<StatusObject>();

        [XmlArray("SLST"), XmlArrayItem(typeof(StatusObject), ElementName = "STAT")]
        public List<StatusObject> Statuses
        {
            get
            {
                return this._Statuses;
            }
            // Appends the given items to the existing list instead of replacing it, so assigning
            // twice keeps both sets; a null value makes AddRange throw.
            set
            {
                this._Statuses.AddRange(value);
            }
        }

        public AvailableStatuses()
        {
            this.MyType = NordeDorType.AvailableStatuses;
        }

        public AvailableStatuses(bool BuildList)
        {
            // Adds entries in a fixed order: Lime/10/"G", Yellow/20/"Y", then Red/30/"R". Their
            // texts come from resources IUnderstandWell, IUnderstandALittle and IDoNotUnderstand.
            if (BuildList)
            {
                StatusObject theStat = new StatusObject(Color.Lime, Resources.IUnderstandWell, 10, "G");
                this._Statuses.Add(theStat);
                theStat = null;
                theStat = new StatusObject(Color.Yellow, Resources.IUnderstandALittle, 20, "Y");
                this._Statuses.Add(theStat);
                theStat = null;
                theStat = new StatusObject(Color.Red, Resources.IDoNotUnderstand, 30, "R");
                this._Statuses.Add(theStat);
                theStat = null;
            }
            this.MyType = NordeDorType.AvailableStatuses;
        }

    }
}
