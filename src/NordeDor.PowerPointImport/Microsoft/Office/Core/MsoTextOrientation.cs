/*
 * Gives text orientations their COM integer codes: 1 to 6 for the orientations and -2 for mixed.
 */
namespace Microsoft.Office.Core
{
	public enum MsoTextOrientation
	{
		msoTextOrientationMixed = -2,
		msoTextOrientationHorizontal = 1,
		msoTextOrientationUpward = 2,
		msoTextOrientationDownward = 3,
		msoTextOrientationVerticalFarEast = 4,
		msoTextOrientationVertical = 5,
		msoTextOrientationHorizontalRotatedFarEast = 6
	} // MsoTextOrientation
} // Microsoft.Office.Core
