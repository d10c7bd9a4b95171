namespace NordeDor.Monitor
{
    /// <summary>
    /// Raised by ProgramBlocker when its block mode or lists change.
    /// </summary>
    public delegate void SettingChanged();
}
