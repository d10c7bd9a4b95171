namespace NordeDor.Monitor
{
    /// <summary>
    /// Parameterless notice raised by the remoting server objects (RemotingServerObjAbstract.Ending).
    /// </summary>
    public delegate void RemotingEvent();
}
