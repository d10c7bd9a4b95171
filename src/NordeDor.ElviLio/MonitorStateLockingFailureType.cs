/*
 * Names three kinds of failure when locking the monitor state.
 */
namespace NordeDor.ElviLio
{
    public enum MonitorStateLockingFailureType
    {
        DKINTERACTION,
        WINPROCESS,
        FENVORIA
    }
}
