namespace NordeDor.ElviLio.Properties {
    using System;

    /// <summary>
    /// Strongly-typed access to Resources.resx.
    /// </summary>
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
                    resourceMan = new global::System.Resources.ResourceManager("NordeDor.ElviLio.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string ActiveFormat {
            get { return ResourceManager.GetString("ActiveFormat", resourceCulture); }
        }

        internal static string AllowAll {
            get { return ResourceManager.GetString("AllowAll", resourceCulture); }
        }

        internal static string AppendPreparedPanel {
            get { return ResourceManager.GetString("AppendPreparedPanel", resourceCulture); }
        }

        internal static string Attributes {
            get { return ResourceManager.GetString("Attributes", resourceCulture); }
        }

        internal static string CaptionHeightPlaceHolder {
            get { return ResourceManager.GetString("CaptionHeightPlaceHolder", resourceCulture); }
        }

        internal static string ChatBase {
            get { return ResourceManager.GetString("ChatBase", resourceCulture); }
        }

        internal static string ChatChooseParticipantSendAll {
            get { return ResourceManager.GetString("ChatChooseParticipantSendAll", resourceCulture); }
        }

        internal static string ChatOff {
            get { return ResourceManager.GetString("ChatOff", resourceCulture); }
        }

        internal static string ChatParticipantDisabled {
            get { return ResourceManager.GetString("ChatParticipantDisabled", resourceCulture); }
        }

        internal static string ChatParticipantToAll {
            get { return ResourceManager.GetString("ChatParticipantToAll", resourceCulture); }
        }

        internal static string ChatParticipantToAllEnabled {
            get { return ResourceManager.GetString("ChatParticipantToAllEnabled", resourceCulture); }
        }

        internal static string ChatParticipantToModerator {
            get { return ResourceManager.GetString("ChatParticipantToModerator", resourceCulture); }
        }

        internal static string ChatReadOnly {
            get { return ResourceManager.GetString("ChatReadOnly", resourceCulture); }
        }

        internal static string ChatStatus {
            get { return ResourceManager.GetString("ChatStatus", resourceCulture); }
        }

        internal static string ClearPanel {
            get { return ResourceManager.GetString("ClearPanel", resourceCulture); }
        }

        internal static string Comments {
            get { return ResourceManager.GetString("Comments", resourceCulture); }
        }

        internal static string CommonMathTypeError {
            get { return ResourceManager.GetString("CommonMathTypeError", resourceCulture); }
        }

        internal static string CommunicationError {
            get { return ResourceManager.GetString("CommunicationError", resourceCulture); }
        }

        internal static string ContextMenuSpacer {
            get { return ResourceManager.GetString("ContextMenuSpacer", resourceCulture); }
        }

        internal static string Copy {
            get { return ResourceManager.GetString("Copy", resourceCulture); }
        }

        internal static string CopyAll {
            get { return ResourceManager.GetString("CopyAll", resourceCulture); }
        }

        internal static string CopyPanel {
            get { return ResourceManager.GetString("CopyPanel", resourceCulture); }
        }

        internal static string CreateNewFolder {
            get { return ResourceManager.GetString("CreateNewFolder", resourceCulture); }
        }

        internal static string CutPanel {
            get { return ResourceManager.GetString("CutPanel", resourceCulture); }
        }

        internal static string DateModified {
            get { return ResourceManager.GetString("DateModified", resourceCulture); }
        }

        internal static string DeletePanel {
            get { return ResourceManager.GetString("DeletePanel", resourceCulture); }
        }

        internal static string Desktop {
            get { return ResourceManager.GetString("Desktop", resourceCulture); }
        }

        internal static string Details {
            get { return ResourceManager.GetString("Details", resourceCulture); }
        }

        internal static string DeviceNotReady {
            get { return ResourceManager.GetString("DeviceNotReady", resourceCulture); }
        }

        internal static string Error {
            get { return ResourceManager.GetString("Error", resourceCulture); }
        }

        internal static string ErrorOpeningLink {
            get { return ResourceManager.GetString("ErrorOpeningLink", resourceCulture); }
        }

        internal static string ErrorRetrievingImages {
            get { return ResourceManager.GetString("ErrorRetrievingImages", resourceCulture); }
        }

        internal static string ErrorSaving {
            get { return ResourceManager.GetString("ErrorSaving", resourceCulture); }
        }

        internal static string FailedToSaveChat {
            get { return ResourceManager.GetString("FailedToSaveChat", resourceCulture); }
        }

        internal static string FilmstripPanelCount {
            get { return ResourceManager.GetString("FilmstripPanelCount", resourceCulture); }
        }

        internal static string FreeSpace {
            get { return ResourceManager.GetString("FreeSpace", resourceCulture); }
        }

        internal static string GroupShareControl {
            get { return ResourceManager.GetString("GroupShareControl", resourceCulture); }
        }

        internal static string IDoNotUnderstand {
            get { return ResourceManager.GetString("IDoNotUnderstand", resourceCulture); }
        }

        internal static string IUnderstandALittle {
            get { return ResourceManager.GetString("IUnderstandALittle", resourceCulture); }
        }

        internal static string IUnderstandWell {
            get { return ResourceManager.GetString("IUnderstandWell", resourceCulture); }
        }

        internal static string Icons {
            get { return ResourceManager.GetString("Icons", resourceCulture); }
        }

        internal static string IllegalCharactersRemovedFromLink {
            get { return ResourceManager.GetString("IllegalCharactersRemovedFromLink", resourceCulture); }
        }

        internal static string IllegalCharactersRemovedFromURL {
            get { return ResourceManager.GetString("IllegalCharactersRemovedFromURL", resourceCulture); }
        }

        internal static string InsertPanelAfter {
            get { return ResourceManager.GetString("InsertPanelAfter", resourceCulture); }
        }

        internal static string InsertPanelBefore {
            get { return ResourceManager.GetString("InsertPanelBefore", resourceCulture); }
        }

        internal static string List {
            get { return ResourceManager.GetString("List", resourceCulture); }
        }

        internal static string ManageWorkGroups {
            get { return ResourceManager.GetString("ManageWorkGroups", resourceCulture); }
        }

        internal static string MeasureStringWithSpacing {
            get { return ResourceManager.GetString("MeasureStringWithSpacing", resourceCulture); }
        }

        internal static string MessageSenderName {
            get { return ResourceManager.GetString("MessageSenderName", resourceCulture); }
        }

        internal static string MessageSenderShort {
            get { return ResourceManager.GetString("MessageSenderShort", resourceCulture); }
        }

        internal static string MonitorChatOutdatedVer {
            get { return ResourceManager.GetString("MonitorChatOutdatedVer", resourceCulture); }
        }

        internal static string MonitorSessionCaps {
            get { return ResourceManager.GetString("MonitorSessionCaps", resourceCulture); }
        }

        internal static string MonitoredWorkstationsN {
            get { return ResourceManager.GetString("MonitoredWorkstationsN", resourceCulture); }
        }

        internal static string MonitoredWorkstationsNOfN {
            get { return ResourceManager.GetString("MonitoredWorkstationsNOfN", resourceCulture); }
        }

        internal static string MyComputer {
            get { return ResourceManager.GetString("MyComputer", resourceCulture); }
        }

        internal static string MyDocuments {
            get { return ResourceManager.GetString("MyDocuments", resourceCulture); }
        }

        internal static string MyNetworkPlaces {
            get { return ResourceManager.GetString("MyNetworkPlaces", resourceCulture); }
        }

        internal static string Name {
            get { return ResourceManager.GetString("Name", resourceCulture); }
        }

        internal static string NameConcat {
            get { return ResourceManager.GetString("NameConcat", resourceCulture); }
        }

        internal static string NetworkErrorRetryMessage {
            get { return ResourceManager.GetString("NetworkErrorRetryMessage", resourceCulture); }
        }

        internal static string NewFolderPrompt {
            get { return ResourceManager.GetString("NewFolderPrompt", resourceCulture); }
        }

        internal static string NextPanel {
            get { return ResourceManager.GetString("NextPanel", resourceCulture); }
        }

        internal static string NoStatus {
            get { return ResourceManager.GetString("NoStatus", resourceCulture); }
        }

        internal static string NordeDor {
            get { return ResourceManager.GetString("NordeDor", resourceCulture); }
        }

        internal static string NordeDorActive {
            get { return ResourceManager.GetString("NordeDorActive", resourceCulture); }
        }

        internal static string NotConnected {
            get { return ResourceManager.GetString("NotConnected", resourceCulture); }
        }

        internal static string Number1 {
            get { return ResourceManager.GetString("Number1", resourceCulture); }
        }

        internal static string PALUsersActiveFormat {
            get { return ResourceManager.GetString("PALUsersActiveFormat", resourceCulture); }
        }

        internal static string ParticipantsInSession {
            get { return ResourceManager.GetString("ParticipantsInSession", resourceCulture); }
        }

        internal static string PastePanel {
            get { return ResourceManager.GetString("PastePanel", resourceCulture); }
        }

        internal static string SaveAllToFile {
            get { return ResourceManager.GetString("SaveAllToFile", resourceCulture); }
        }

        internal static string SaveMonitorChat {
            get { return ResourceManager.GetString("SaveMonitorChat", resourceCulture); }
        }

        internal static string SelectAParticipant {
            get { return ResourceManager.GetString("SelectAParticipant", resourceCulture); }
        }

        internal static string SessionListError {
            get { return ResourceManager.GetString("SessionListError", resourceCulture); }
        }

        internal static string ShareControl {
            get { return ResourceManager.GetString("ShareControl", resourceCulture); }
        }

        internal static string SharedNotebook {
            get { return ResourceManager.GetString("SharedNotebook", resourceCulture); }
        }

        internal static string Size {
            get { return ResourceManager.GetString("Size", resourceCulture); }
        }

        internal static string Status {
            get { return ResourceManager.GetString("Status", resourceCulture); }
        }

        internal static string TextDocumentFilter {
            get { return ResourceManager.GetString("TextDocumentFilter", resourceCulture); }
        }

        internal static string TextInsideParens {
            get { return ResourceManager.GetString("TextInsideParens", resourceCulture); }
        }

        internal static string TotalSize {
            get { return ResourceManager.GetString("TotalSize", resourceCulture); }
        }

        internal static string Type {
            get { return ResourceManager.GetString("Type", resourceCulture); }
        }

        internal static string UserID {
            get { return ResourceManager.GetString("UserID", resourceCulture); }
        }

        internal static string Ver52 {
            get { return ResourceManager.GetString("Ver52", resourceCulture); }
        }

        internal static string VolumeMeterFail {
            get { return ResourceManager.GetString("VolumeMeterFail", resourceCulture); }
        }

        internal static System.Drawing.Bitmap arrowdown {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("arrowdown", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap arrowup {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("arrowup", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap filmstrip_refresh {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("filmstrip_refresh", resourceCulture))); }
        }
    }
}
