/*
 * Declares a dispatch-only COM interface with a count and indexed float values that can be read
 * and written.
 */
namespace Microsoft.Office.Interop.PowerPoint
{
	using System;
	using System.Runtime.InteropServices;

	[ComVisible(true), Guid("9149347C-5A91-11CF-8700-00AA0060263B"), ComImport, InterfaceType(2)]
	public interface Adjustments
	{
		
		[DispId(2)]
		int Count {
		[DispId(2)]
		get;
		}
		
		/// <summary>
		/// The indexer uses dispatch ID 0, the default member, so each value is read or set by its
		/// index.
		/// </summary>
		[DispId(0)]
		float this[[In] int Index]
		{
		[DispId(0)]
		get;
		[DispId(0)]
		[param:In]
		set;
		}
		
	} // Adjustments

} // Microsoft.Office.Interop.PowerPoint
