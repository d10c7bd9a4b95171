/*
 * Gives fill kinds their COM integer codes: 1 to 6 for the kinds and -2 for mixed.
 */
namespace Microsoft.Office.Core
{
	public enum MsoFillType
	{
		msoFillMixed = -2,
		msoFillSolid = 1,
		msoFillPatterned = 2,
		msoFillGradient = 3,
		msoFillTextured = 4,
		msoFillBackground = 5,
		msoFillPicture = 6
	} // MsoFillType
} // Microsoft.Office.Core
