namespace Microsoft.Office.Core
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// -2 is reported for mixed selections; the rest must keep their COM values.
	/// </summary>
	[TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoTextOrientation")]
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
