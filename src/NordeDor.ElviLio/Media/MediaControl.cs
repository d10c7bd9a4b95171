/*
 * Defines a media component that starts and stops a listener or a sender for a session Guid. It
 * reports its running state through IMediaEvent callbacks and tells whether it is the host.
 */
namespace NordeDor.ElviLio.Media
{
    using System;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using NordeDor.Common;
    public delegate void IMediaEvent(bool Running);
    public interface IMediaControl
    {
        int GetInstConfig();
        int StartListener(Guid sessionid, ref string sAppName);
        int StartSender(Guid sessionid, ref string sAppName);
        int StopListener();
        int StopSender();
        void Advise(IMediaEvent handler);
        void UnAdvise(IMediaEvent handler);
        void BringToFront();
        event IMediaEvent StatusChange;
        bool IsRunning{get;}
        bool IsHost { get; }
    }
}
