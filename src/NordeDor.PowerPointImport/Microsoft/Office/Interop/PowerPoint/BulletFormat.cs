/*
 * Dispatch-only COM interface for bullet settings, called by DispId; Visible holds DispId 0, the
 * default member, so it must keep that id.
 */
namespace Microsoft.Office.Interop.PowerPoint
{

	using System.Reflection;
	using System.Runtime.InteropServices;

	// Has default member
	[ComVisible(true), Guid("91493497-5A91-11CF-8700-00AA0060263B"), ComImport, DefaultMember("Visible"), InterfaceType(2)]
	public interface BulletFormat
	{
		
		/// <summary>
		/// Visible is an MsoTriState, so true reads back as msoTrue (-1), not 1.
		/// </summary>
		[DispId(0)]
		Microsoft.Office.Core.MsoTriState Visible
		{
			get;
			[param:In]
			set;
		}
		
		[DispId(2008)]
		PpBulletType Type
		{
			get;
			[param:In]
			set;
		}
		
		[DispId(2009)]
		PpNumberedBulletStyle Style
		{
			get;
			[param:In]
			set;
		}
		
	} // BulletFormat

} // Microsoft.Office.Interop.PowerPoint
