//------------------------------------------------------------------------------
// Strongly typed resource class for Resources.resx (StronglyTypedResourceBuilder form).
//------------------------------------------------------------------------------

namespace NordeDor.ElviLio.Controls.Properties {

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("NordeDor.ElviLio.Controls.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string BackgroundDirectoryNotFound {
            get { return ResourceManager.GetString("BackgroundDirectoryNotFound", resourceCulture); }
        }

        internal static string BackgroundFileNotFound {
            get { return ResourceManager.GetString("BackgroundFileNotFound", resourceCulture); }
        }

        internal static string BeforePerformingRemoveAudio {
            get { return ResourceManager.GetString("BeforePerformingRemoveAudio", resourceCulture); }
        }

        internal static string Blank {
            get { return ResourceManager.GetString("Blank", resourceCulture); }
        }

        internal static string Cancel {
            get { return ResourceManager.GetString("Cancel", resourceCulture); }
        }

        internal static string ContentPastingTooLargeTB {
            get { return ResourceManager.GetString("ContentPastingTooLargeTB", resourceCulture); }
        }

        internal static string Copy {
            get { return ResourceManager.GetString("Copy", resourceCulture); }
        }

        internal static string CopyPanel {
            get { return ResourceManager.GetString("CopyPanel", resourceCulture); }
        }

        internal static string Cut {
            get { return ResourceManager.GetString("Cut", resourceCulture); }
        }

        internal static string DefaultPrivateNotesBackground {
            get { return ResourceManager.GetString("DefaultPrivateNotesBackground", resourceCulture); }
        }

        internal static string Delete {
            get { return ResourceManager.GetString("Delete", resourceCulture); }
        }

        internal static string DoNotShowAgain {
            get { return ResourceManager.GetString("DoNotShowAgain", resourceCulture); }
        }

        internal static string ErrTringToPasteSelection {
            get { return ResourceManager.GetString("ErrTringToPasteSelection", resourceCulture); }
        }

        internal static string ErrTryingToUndo {
            get { return ResourceManager.GetString("ErrTryingToUndo", resourceCulture); }
        }

        internal static string Error {
            get { return ResourceManager.GetString("Error", resourceCulture); }
        }

        internal static string FilePointedToNotFound {
            get { return ResourceManager.GetString("FilePointedToNotFound", resourceCulture); }
        }

        internal static string GraphPaper {
            get { return ResourceManager.GetString("GraphPaper", resourceCulture); }
        }

        internal static string IllegalCharRemoved {
            get { return ResourceManager.GetString("IllegalCharRemoved", resourceCulture); }
        }

        internal static string LinedPaper {
            get { return ResourceManager.GetString("LinedPaper", resourceCulture); }
        }

        internal static string NoAppWithFileOrUrl {
            get { return ResourceManager.GetString("NoAppWithFileOrUrl", resourceCulture); }
        }

        internal static string NordeDor {
            get { return ResourceManager.GetString("NordeDor", resourceCulture); }
        }

        internal static string OK {
            get { return ResourceManager.GetString("OK", resourceCulture); }
        }

        internal static string OtherBackgrounds {
            get { return ResourceManager.GetString("OtherBackgrounds", resourceCulture); }
        }

        internal static string Paste {
            get { return ResourceManager.GetString("Paste", resourceCulture); }
        }

        internal static string PastePanel {
            get { return ResourceManager.GetString("PastePanel", resourceCulture); }
        }

        internal static string PasteWarning {
            get { return ResourceManager.GetString("PasteWarning", resourceCulture); }
        }

        internal static string PossibleAnswers {
            get { return ResourceManager.GetString("PossibleAnswers", resourceCulture); }
        }

        internal static string Redo {
            get { return ResourceManager.GetString("Redo", resourceCulture); }
        }

        internal static string Refresh {
            get { return ResourceManager.GetString("Refresh", resourceCulture); }
        }

        internal static string SelectAll {
            get { return ResourceManager.GetString("SelectAll", resourceCulture); }
        }

        internal static string SelectPanel {
            get { return ResourceManager.GetString("SelectPanel", resourceCulture); }
        }

        internal static string SendPanelToSession {
            get { return ResourceManager.GetString("SendPanelToSession", resourceCulture); }
        }

        internal static string TextBoxLimit {
            get { return ResourceManager.GetString("TextBoxLimit", resourceCulture); }
        }

        internal static string Undo {
            get { return ResourceManager.GetString("Undo", resourceCulture); }
        }

        internal static string UsersCannotPasteAudio {
            get { return ResourceManager.GetString("UsersCannotPasteAudio", resourceCulture); }
        }

        internal static string UsersCannotPasteProjectorMode {
            get { return ResourceManager.GetString("UsersCannotPasteProjectorMode", resourceCulture); }
        }

        internal static string Warning {
            get { return ResourceManager.GetString("Warning", resourceCulture); }
        }
    }
}
