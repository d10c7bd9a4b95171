namespace NordeDor.ElviLio.Controls
{
    using System.Windows.Controls.Primitives;

    /// <summary>
    /// Extending the thumb class by removing all accessibility because the class causes exceptions.
    /// </summary>
    internal class NordeDorThumb : Thumb
    {
        /// <summary>
        /// Constructor class for the thumb object extension.
        /// </summary>
        public NordeDorThumb()
            :base()
        {
        }

        /// <summary>
        /// Overrides the automation peer by resting it to null.
        /// </summary>
        /// <returns>a null automatio peer.</returns>
        protected override System.Windows.Automation.Peers.AutomationPeer OnCreateAutomationPeer()
        {
            // Returning null gives the thumb no automation peer, so automation clients never query
            // it.
            return null;
        }
    }
}
