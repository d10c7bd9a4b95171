namespace NordeDor.Monitor.Features.UrlBlock
{
    /// <summary>
    /// Where a browser window stands in UrlBlocker's state machine: NEW (not seen yet),
    /// AE_FOCUS_WAIT (the user is typing in the address bar), TITLE_WAIT (redirected, waiting for
    /// the block page) or IS_FULLSCREEN.
    /// </summary>
    public enum BlockingState
    {
        NEW,
        AE_FOCUS_WAIT,
        TITLE_WAIT,
        IS_FULLSCREEN
    }
}
