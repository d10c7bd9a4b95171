namespace NordeDor.ElviLio.Controls.PowerPointAddin {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")]
    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class ThisRibbonCollection : Microsoft.Office.Tools.Ribbon.RibbonCollectionBase, Microsoft.Office.Tools.Ribbon.RibbonReadOnlyCollection {
        internal NordeDorRibbon NordeDorRibbon {
            get {
                return this.GetRibbon<NordeDorRibbon>();
            }
        }

        Microsoft.Office.Tools.Ribbon.IRibbonExtension Microsoft.Office.Tools.Ribbon.RibbonReadOnlyCollection.GetRibbon(System.Type ribbonType) {
            return base.GetRibbon(ribbonType);
        }

        System.Collections.Generic.IList<Microsoft.Office.Tools.Ribbon.IRibbonExtension> Microsoft.Office.Tools.Ribbon.RibbonReadOnlyCollection.GetRibbonContextCollection(object context, System.Type ribbonType) {
            return base.GetRibbonContextCollection(context, ribbonType);
        }
    }
}
