using System.Xml.Serialization;

namespace NordeDor.ElviLio.Graphics
{
	/// <summary>
	/// Summary description for Group.
	/// </summary>
	[XmlRoot(ElementName="GRP")]
	public class Group : GraphicsObject
	{
		/// <summary>
		/// Property used in .NET XML Serialization
		/// </summary>
		[XmlAttribute(AttributeName="GTYP")]
		public GroupType myGroupType;
		
		/// <summary>
		/// Constructors
		/// </summary>
		public Group() : base()
		{
			MyType = NordeDorType.Group;
		}

		/// <summary>
		/// MyType is set after base(), so base code cannot override it.
		/// </summary>
		public Group(GroupType type) : base()
		{
			myGroupType = type;
			MyType = NordeDorType.Group;
		}
	}
}
