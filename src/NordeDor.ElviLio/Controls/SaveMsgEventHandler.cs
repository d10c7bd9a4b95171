/*
 * Declares the save message handler, taking a sender and NBSaveMsgEventArgs.
 */
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    public delegate void SaveMsgEventHandler(object sender, NBSaveMsgEventArgs args);
}
