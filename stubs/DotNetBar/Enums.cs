// Stand-in for DevComponents DotNetBar: the enumerations NordeDor's forms set (values named by their callers).
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public enum eAlertAnimation { None, BottomToTop }
    public enum eBallonStyle { Balloon, Alert }
    public enum eBorderSide { None = 0, Left = 1, Right = 2, Top = 4, Bottom = 8 }
    public enum eBorderType { None, SingleLine, Etched, RaisedInner }
    public enum eButtonColor { Default, OrangeWithBackground }
    public enum eButtonStyle { Default, ImageAndText, TextOnlyAlways }
    public enum eCategorizeMode { RibbonBar, Categories }
    public enum eCheckBoxStyle { CheckBox, RadioButton }
    public enum eCollapseDirection { TopToBottom, BottomToTop, LeftToRight, RightToLeft }
    public enum eColorSchemePart { None, BarBackground, BarBackground2, ItemText, PanelBackground, PanelBackground2, PanelBorder, PanelText }
    public enum eCornerType { Inherit, Square, Rounded }
    public enum eDockSide { None, Left, Right, Top, Bottom }
    public enum eDotNetBarStyle { Office2003, VS2005, Office2007 }
    public enum eGrabHandleStyle { None, Caption }
    public enum eHorizontalItemsAlignment { Left, Center, Right }
    public enum eVerticalItemsAlignment { Top, Middle, Bottom }
    public enum eHotTrackingStyle { Default, Image }
    public enum eImagePosition { Left, Top }
    public enum eItemAlignment { Near, Center, Far }
    public enum eMenuVisibility { VisibleIfRecentlyUsed, VisibleAlways }
    public enum eOrientation { Horizontal, Vertical }
    public enum ePopupAnimation { None, SystemDefault }
    public enum ePopupSide { Default, Top }
    public enum eSliderLabelPosition { Left, Right }
    public enum eStyle { Office2007, Metro }
    public enum eStyleBackgroundImage { Stretch, Tile }
    public enum eStyleBorderType { None, Solid }
    public enum eStyleTextAlignment { Near, Center, Far }
    public enum eTabCloseButtonPosition { Left, Right }
    public enum eTabLayoutType { FixedWithNavigationBox }
    public enum eTabStripAlignment { Top, Bottom }
    public enum eTabStripStyle { VS2005 }
    /// <summary>Colour index of a tab (the callers pass numbers only); TabStrip draws from a small palette.</summary>
    public enum eTabItemColor { Default }
    /// <summary>Colour index of a contextual tab group (the callers pass numbers only).</summary>
    public enum eRibbonTabGroupColor { Default }

    /// <summary>Keyboard shortcuts of items; each value is its WinForms key combination.</summary>
    public enum eShortcut
    {
        None = 0,
        F1 = Keys.F1, F2 = Keys.F2, F3 = Keys.F3, F5 = Keys.F5, F6 = Keys.F6, F7 = Keys.F7, F8 = Keys.F8, F9 = Keys.F9, F11 = Keys.F11, F12 = Keys.F12,
        AltF4 = Keys.Alt | Keys.F4,
        CtrlC = Keys.Control | Keys.C, CtrlF = Keys.Control | Keys.F, CtrlJ = Keys.Control | Keys.J, CtrlN = Keys.Control | Keys.N,
        CtrlO = Keys.Control | Keys.O, CtrlP = Keys.Control | Keys.P, CtrlR = Keys.Control | Keys.R, CtrlS = Keys.Control | Keys.S,
        CtrlV = Keys.Control | Keys.V, CtrlX = Keys.Control | Keys.X, CtrlZ = Keys.Control | Keys.Z,
        CtrlF2 = Keys.Control | Keys.F2, CtrlF3 = Keys.Control | Keys.F3, CtrlF7 = Keys.Control | Keys.F7, CtrlF8 = Keys.Control | Keys.F8,
        CtrlShiftA = Keys.Control | Keys.Shift | Keys.A, CtrlShiftD = Keys.Control | Keys.Shift | Keys.D, CtrlShiftE = Keys.Control | Keys.Shift | Keys.E,
        CtrlShiftF = Keys.Control | Keys.Shift | Keys.F, CtrlShiftO = Keys.Control | Keys.Shift | Keys.O, CtrlShiftP = Keys.Control | Keys.Shift | Keys.P,
        CtrlShiftQ = Keys.Control | Keys.Shift | Keys.Q, CtrlShiftR = Keys.Control | Keys.Shift | Keys.R, CtrlShiftS = Keys.Control | Keys.Shift | Keys.S,
        CtrlShiftW = Keys.Control | Keys.Shift | Keys.W, CtrlShiftF7 = Keys.Control | Keys.Shift | Keys.F7
    }
}
