/*
 * Gives text-effect alignments their COM integer codes: 1 to 6 for the alignments and -2 for the
 * mixed case.
 */
namespace Microsoft.Office.Core
{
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
