namespace NordeDor.Monitor
{
    /// <summary>
    /// Parameterless notice raised by the remoting server objects (RemotingServerObjAbstract.Ending).
    /// </summary>
    public delegate void RemotingEvent();

    /// <summary>
    /// Raised by ProgramBlocker when its block mode or lists change.
    /// </summary>
    public delegate void SettingChanged();
}
