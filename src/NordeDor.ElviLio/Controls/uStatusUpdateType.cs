/*
 * Lists the three kinds of status change: add, delete or update.
 */
namespace NordeDor.ElviLio.Controls
{
    public enum uStatusUpdateType
    {
        Add,
        Delete,
        Update
    }
}
