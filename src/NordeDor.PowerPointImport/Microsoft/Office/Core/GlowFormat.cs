/*
 * Declares a dispatch-only COM interface for a glow effect whose one member, the radius, can be
 * read and written.
 */
namespace Microsoft.Office.Core
{

	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("000C03BD-0000-0000-C000-000000000046"), ComImport, InterfaceType(2)]
	public interface GlowFormat : _IMsoDispObj
	{
		
		[DispId(1)]
		float Radius
		{
			get;
			[param:In]
			set;
		}
		
	} // GlowFormat

} // Microsoft.Office.Core
