namespace Microsoft.Office.Core
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// Members other than Mixed run from 1 to 6; -2 means the selection has different alignments.
	/// </summary>
	[TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoTextEffectAlignment")]
	public enum MsoTextEffectAlignment
	{
		msoTextEffectAlignmentMixed = -2,
		msoTextEffectAlignmentLeft = 1,
		msoTextEffectAlignmentCentered = 2,
		msoTextEffectAlignmentRight = 3,
		msoTextEffectAlignmentLetterJustify = 4,
		msoTextEffectAlignmentWordJustify = 5,
		msoTextEffectAlignmentStretchJustify = 6
	} // MsoTextEffectAlignment
} // Microsoft.Office.Core
