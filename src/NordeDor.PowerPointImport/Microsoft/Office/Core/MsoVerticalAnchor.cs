/*
 * Gives vertical anchors their COM integer codes: 1 to 5 for the anchors and -2 for mixed.
 */
namespace Microsoft.Office.Core
{
	public enum MsoVerticalAnchor
	{
		msoVerticalAnchorMixed = -2,
		msoAnchorTop = 1,
		msoAnchorTopBaseline = 2,
		msoAnchorMiddle = 3,
		msoAnchorBottom = 4,
		msoAnchorBottomBaseLine = 5
	} // MsoVerticalAnchor
} // Microsoft.Office.Core
