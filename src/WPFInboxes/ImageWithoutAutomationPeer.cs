using System.Windows.Automation.Peers;
using System.Windows.Controls;
namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// http://msdn.microsoft.com/en-us/library/system.windows.automation.peers.automationpeer.aspx
    /// Provides an automation peer that always returns null (which the UIAutomationCore.dll framework will interpret as "do nothing")
    /// </summary>
    public class ImageWithoutAutomationPeer : Image
    {
        /// <summary>
        /// Returning no peer keeps this image out of the UI Automation tree.
        /// </summary>
        protected override AutomationPeer OnCreateAutomationPeer()
        {
            return null;
        }
    }
}
