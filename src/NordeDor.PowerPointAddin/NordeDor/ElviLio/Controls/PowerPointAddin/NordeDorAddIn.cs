using System;
using System.IO;
using Microsoft.Office.Tools.Ribbon;

namespace NordeDor.ElviLio.Controls.PowerPointAddin
{
    /// <summary>The add-in PowerPoint loads: it takes the host's application object and shows the NordeDor ribbon.</summary>
    public partial class NordeDorAddIn : Microsoft.Office.Tools.AddInBase
    {
        internal Microsoft.Office.Interop.PowerPoint.Application Application;

        protected override void Initialize()
        {
            Application = (Microsoft.Office.Interop.PowerPoint.Application)HostApplication;
            Globals.NordeDorAddIn = this;
            // Poll pictures are exported into this folder before they are placed on a slide.
            Directory.CreateDirectory(Environment.GetEnvironmentVariable("TMP") + "\\NordeDor");
        }

        protected override IRibbonExtension[] CreateRibbonObjects()
        {
            return new IRibbonExtension[] { new NordeDorRibbon() };
        }
    }

    /// <summary>The add-in's entry points for its own code.</summary>
    internal sealed partial class Globals
    {
        internal static NordeDorAddIn NordeDorAddIn;

        private static ThisRibbonCollection ribbons;
        internal static ThisRibbonCollection Ribbons
        {
            get { return ribbons ?? (ribbons = new ThisRibbonCollection()); }
        }
    }
}
