using System;

namespace NordeDor.Common
{
    /// <summary>
    /// Progress of a notebook save to the server: pIndex of pTotal messages sent.
    /// </summary>
    public class NBSaveMsgEventArgs : EventArgs
    {
        public NBSaveMsgEventArgs(int index, int total)
        {
            pIndex = index;
            pTotal = total;
        }

        public int pIndex { get; private set; }
        public int pTotal { get; private set; }
    }
}
