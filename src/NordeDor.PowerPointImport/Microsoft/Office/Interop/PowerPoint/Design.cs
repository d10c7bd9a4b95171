/*
 * Declares a dispatch-only COM interface for a design that returns its slide master as a Master
 * interface.
 */
namespace Microsoft.Office.Interop.PowerPoint
{

	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("914934D7-5A91-11CF-8700-00AA0060263B"), ComImport, InterfaceType(2)]
	public interface Design
	{
		
		[DispId(2003)]
		Master SlideMaster {[return: MarshalAs(UnmanagedType.Interface)] get;}
		
	} // Design

} // Microsoft.Office.Interop.PowerPoint
