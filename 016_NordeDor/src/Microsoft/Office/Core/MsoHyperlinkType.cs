namespace Microsoft.Office.Core
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// The values are passed to COM as they are and must not be renumbered.
	/// </summary>
	[TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoHyperlinkType")]
	public enum MsoHyperlinkType
	{
		msoHyperlinkRange = 0,
		msoHyperlinkShape = 1,
		msoHyperlinkInlineShape = 2
	} // MsoHyperlinkType
} // Microsoft.Office.Core
