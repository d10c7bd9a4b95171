/*
 * A Windows Forms label subclass that adds no behaviour of its own.
 */
using System.Windows.Forms;

namespace NordeDor.ElviLio.Controls
{
    public class TabletTimeStamp : System.Windows.Forms.Label
    {
        /// <summary>
        /// Only calls the base Label constructor.
        /// </summary>
        public TabletTimeStamp()
            : base()
        {
        }
    }
}
