/*
 * Dispatch-only COM interface for an enumerable range of text, with Text as its default member and
 * a Font getter marshaled as a Font2 interface.
 */
namespace Microsoft.Office.Core
{

	using System.Collections;
	using System.Reflection;
	using System.Runtime.InteropServices;

	// Supports Enumeration
	// Has default member
	[ComVisible(true), Guid("000C0397-0000-0000-C000-000000000046"), ComImport, DefaultMember("Text"), InterfaceType(2)]
	public interface TextRange2 : _IMsoDispObj, IEnumerable
	{
		
		[DispId(11)]
		Font2 Font {[return: MarshalAs(UnmanagedType.Interface)] get;}

		
	} // TextRange2

} // Microsoft.Office.Core
