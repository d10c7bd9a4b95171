/*
 * Declares a dispatch-only COM interface whose single member reads the fill's type as an
 * MsoFillType.
 */
namespace Microsoft.Office.Core
{

	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("000C0314-0000-0000-C000-000000000046"), ComImport, InterfaceType(2)]
	public interface FillFormat : _IMsoDispObj
	{
		//
		[DispId(112)]
		MsoFillType Type {get;}
		
	} // FillFormat

} // Microsoft.Office.Core
