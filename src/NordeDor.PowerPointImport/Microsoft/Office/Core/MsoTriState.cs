/*
 * Encodes COM tri-state flags, with msoTrue as -1 and msoCTrue as 1.
 */
namespace Microsoft.Office.Core
{
	public enum MsoTriState
	{
		msoTrue = -1,
		msoFalse = 0,
		msoCTrue = 1,
		msoTriStateToggle = -3,
		msoTriStateMixed = -2
	} // MsoTriState
} // Microsoft.Office.Core
