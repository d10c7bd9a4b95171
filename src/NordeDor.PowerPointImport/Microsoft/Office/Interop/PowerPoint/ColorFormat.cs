/*
 * Dispatch-only COM interface for a color; RGB holds DispId 0, the default member, and
 * TintAndShade is read and written through DispId 103.
 */
namespace Microsoft.Office.Interop.PowerPoint
{

	using System.Reflection;
	using System.Runtime.InteropServices;

	// Has default member
	[ComVisible(true), Guid("91493452-5A91-11CF-8700-00AA0060263B"), ComImport, DefaultMember("RGB"), InterfaceType(2)]
	public interface ColorFormat
	{
		
		[DispId(0)]
		int RGB
		{
			get;
			[param:In]
			set;
		}
		
		[DispId(103)]
		float TintAndShade
		{
			get;
			[param:In]
			set;
		}
		
	} // ColorFormat

} // Microsoft.Office.Interop.PowerPoint
