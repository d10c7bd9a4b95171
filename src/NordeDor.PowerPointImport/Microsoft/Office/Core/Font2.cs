/*
 * Declares a dispatch-only COM interface for a font, with a size that can be read and written.
 */
namespace Microsoft.Office.Core
{

	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("000C039A-0000-0000-C000-000000000046"), ComImport, InterfaceType(2)]
	public interface Font2 : _IMsoDispObj
	{
		
		[DispId(9)]
		float Size
		{
			get;
			[param:In]
			set;
		}
		
		/// <summary>
		/// The fill is returned as a COM interface and typed as FillFormat.
		/// </summary>
		[DispId(15)]
		FillFormat Fill {[return: MarshalAs(UnmanagedType.Interface)] get;}
		
	} // Font2

} // Microsoft.Office.Core
