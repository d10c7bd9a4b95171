/*
 * Declares the callbacks for session data and session errors, and the session action: none, start
 * or join.
 */
namespace NordeDor.ElviLio.Client
{
    // http://msdn2.microsoft.com/en-us/library/system.net.webclient.aspx



    public delegate void SessionDataDelegate(SessionDataInfo sData);
    public delegate void SessionErrorDelegate(int errorCode, string errorMessage);

    public enum SessionAction
    {
        None,
        Start,
        Join
    }
}
