/*
 * Enumerates scroll modes: none, horizontal only, or vertical only.
 */
namespace NordeDor.ElviLio.Monitor
{
	using System.Windows.Forms;

	public enum ScrollType 
	{
		noScroll, 
		horizontalOnly	,
		verticalOnly
	};
}
