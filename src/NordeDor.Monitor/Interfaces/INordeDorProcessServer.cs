namespace NordeDor.Monitor.Interfaces
{
    /// <summary>
    /// The hidden host form of a helper program (dkInteraction, fenvoRia): keeps itself off screen
    /// and serves its remoting object over an IPC channel until the service ends it.
    /// </summary>
    public interface INordeDorProcessServer
    {
        void MoveFormAwayFromVisibleScreenArea();
        void StartIPC();
        void StopIPC();
        void CloseThis();
    }
}
