using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using DevComponents.DotNetBar;

using System.Media;
using DevComponents.DotNetBar.Controls;

namespace NordeDor.ZalvaTro
{
    // Everything that is needed to handle button states
    // while tabs are switch back and forth and for tab
    // specific actions.
    public class BlockButtonState
    {
        private ButtonItem _btnAttn;
        private ButtonItem _btnBlock;
        private ButtonItem _btnFilter;

        /// <summary>
        /// Keeps references to the shared toolbar buttons rather than copies, so one set of buttons
        /// serves every tab.
        /// </summary>
        public BlockButtonState(ButtonItem btnAttn, ButtonItem btnBlock,
            ButtonItem btnFilter)
        {
            this._btnAttn = btnAttn;
            this._btnBlock = btnBlock;
            this._btnFilter = btnFilter;
        }

        /// <summary>
        /// The three flags start false, since the constructor only stores the buttons and never
        /// reads their current checked state.
        /// </summary>
        public bool AttentionOn { get; set; }
        public bool AppblockOn { get; set; }
        public bool UrlfilterOn { get; set; }
    }
}
