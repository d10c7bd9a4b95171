namespace Microsoft.Office.Core
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// COM true is -1, not 1, so test against msoTrue and do not cast a bool.
	/// </summary>
	[TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoTriState")]
	public enum MsoTriState
	{
		msoTrue = -1,
		msoFalse = 0,
		msoCTrue = 1,
		msoTriStateToggle = -3,
		msoTriStateMixed = -2
	} // MsoTriState
} // Microsoft.Office.Core
