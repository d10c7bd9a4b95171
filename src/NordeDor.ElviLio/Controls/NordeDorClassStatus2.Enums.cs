namespace NordeDor.ElviLio.Controls
{
    public partial class NordeDorClassStatus2
    {
        /// <summary>
        /// Images of the Icons list, in the order the icon rows show them.
        /// </summary>
        private enum Icon { Control, Panels }

        /// <summary>
        /// Positions in the user context menu (cxmUser).
        /// </summary>
        private enum EmpcxmMembers { retrieve }
    }
}
