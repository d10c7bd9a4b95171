/*
 * Abstract base for control objects; its Copy returns a memberwise clone by default.
 */
using System.Xml.Serialization;


namespace NordeDor.ElviLio.Controls {
	public abstract class ControlsObject:NordeDorObject
	{
        public ControlsObject()
		{
		}

        public virtual ControlsObject Copy()
        {
            return (ControlsObject)MemberwiseClone();
        }
    }
}
