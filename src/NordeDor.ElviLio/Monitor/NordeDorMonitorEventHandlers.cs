namespace NordeDor.ElviLio.Monitor
{
    // http://msdn2.microsoft.com/en-us/library/system.net.webclient.aspx

    using System.Threading;


    public delegate void AddedEventHandler();

    /// <summary>
    /// Carries monitor event data.
    /// </summary>
    public delegate void NordeDorMonitorEvent(MonitorEventData o);

    /// <summary>
    /// Defines whether the command is a start, stop command or
    /// request to start/stop
    /// </summary>
    public enum CmdType : byte
    {
        Start, Stop, RequestToStart, Resize,
        // The names the instructor's monitor broadcast uses.
        StartDemo = Start, StopDemo = Stop, RequestToStartDemo = RequestToStart, SetDisplaySize = Resize
    }     

}
