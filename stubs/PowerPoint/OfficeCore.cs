// Stand-in for the Office core type library (Microsoft.Office.Core): the shared types the PowerPoint
// object model and the ribbon use. Only the members the add-in and the importer call are declared.
namespace Microsoft.Office.Core
{
    using System.Runtime.InteropServices;

    /// <summary>Base of the Office drawing interfaces; it adds nothing the callers use.</summary>
    public interface _IMsoDispObj { }

    public enum MsoAutoShapeType { msoShapeMixed = -2, msoShapeRectangle = 1 }

    public enum MsoShapeType
    {
        msoShapeTypeMixed = -2, msoAutoShape = 1, msoChart = 3, msoGroup = 6, msoLine = 9,
        msoPicture = 13, msoPlaceholder = 14, msoTextBox = 17, msoTable = 19
    }

    public enum MsoZOrderCmd { msoBringToFront = 0, msoSendToBack = 1, msoBringForward = 2, msoSendBackward = 3 }

    /// <summary>Size of a ribbon control.</summary>
    public enum RibbonControlSize { RibbonControlSizeRegular = 0, RibbonControlSizeLarge = 1 }

    public delegate void _CommandBarsEvents_OnUpdateEventHandler();

    /// <summary>The host's command bars; OnUpdate fires when the host refreshes its menus.</summary>
    public interface CommandBars
    {
        bool AdaptiveMenus { get; set; }
        event _CommandBarsEvents_OnUpdateEventHandler OnUpdate;
    }
}
