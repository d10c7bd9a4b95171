/*
 * Declares a dispatch-only COM interface for an action setting that exposes only its parent,
 * returned as an IDispatch object.
 */
namespace Microsoft.Office.Interop.PowerPoint
{

	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("9149348D-5A91-11CF-8700-00AA0060263B"), ComImport, InterfaceType(2)]
	public interface ActionSetting
	{
		
		[DispId(2002)]
		object Parent {[return: MarshalAs(UnmanagedType.IDispatch)] get;}

		
	} // ActionSetting

} // Microsoft.Office.Interop.PowerPoint
