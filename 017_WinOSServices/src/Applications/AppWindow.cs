namespace WinOSServices.Applications
{
    /// <summary>
    /// Raised with the app window that became active.
    /// </summary>
    public delegate void AppActiveEventHandler(AppWindow app);
    public delegate void NewAppEventHandler(AppWindow app);
}
