using System.Reflection;

// NordeDorSettings.Version and ClientCom.Version report this number: it is the client version
// sent as VRS and stamped on saved notebooks (NoteBook converts files older than 5.2.0.0), set to
// the newest server feature level the client checks for (5.5.21, ServerVersionNumber 5052100).
[assembly: AssemblyVersion("5.5.21.0")]
[assembly: AssemblyFileVersion("5.5.21.0")]
