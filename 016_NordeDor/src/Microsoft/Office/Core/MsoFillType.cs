namespace Microsoft.Office.Core
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// The values must equal the COM constants; -2 is returned when a selection mixes fill types.
	/// </summary>
	[TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoFillType")]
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
