/*
 * Holds a user ID and an on-task flag as a plain settable pair.
 */
namespace NordeDor.ElviLio.Controls
{
    public class tStatus
    {
        public string userID { get; set; }
        public bool onTask { get; set; }

        public tStatus()
        { 
        }
    }
}
