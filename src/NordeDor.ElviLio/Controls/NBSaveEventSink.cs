/*
 * Relays save-message events: handlers join and leave through Advise and Unadvise, and
 * HandleNBSaveEvent forwards each sender and arguments to them.
 */
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    public class NBSaveEventSink : INBSaveEventSink
    {
        public void HandleNBSaveEvent(object o, NBSaveMsgEventArgs e)
        {
            // With no subscribers the event is null, and invoking it would throw.
            if (SaveMsg != null)
            {
                SaveMsg(o, e);
            }
        }
        public event SaveMsgEventHandler SaveMsg;

        public void Advise(SaveMsgEventHandler handler)
        {
            this.SaveMsg += new SaveMsgEventHandler(handler);
        }

        public void Unadvise(SaveMsgEventHandler handler)
        {
            // Removing a handler that was never added changes nothing.
            this.SaveMsg -= new SaveMsgEventHandler(handler);
        }
    }
}
