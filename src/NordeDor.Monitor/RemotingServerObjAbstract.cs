/*
 * Provides an abstract base for a remoting server object that other processes reach by reference
 * as a MarshalByRefObject. Static fields hold process-wide values such as a host window handle and
 * host object. End resets the workstation state through the subclass's setMyState with a fresh
 * instance, raises the static Ending event and returns 0.
 */
using System;
using System.Threading;
using System.Diagnostics;
using System.Windows.Forms;
using System.Runtime;

using NordeDor.Common;

namespace NordeDor.Monitor
{
    public abstract class RemotingServerObjAbstract : MarshalByRefObject
    {
        public static IntPtr HostWindowHandle = IntPtr.Zero;
        public static Object host = null;
        static public event RemotingEvent Ending;
        public NordeDor.ElviLio.Monitor.MonitorEventWksState myState = new NordeDor.ElviLio.Monitor.MonitorEventWksState();
        public static string ClassName = "RemotingServerObjAbstract";
        public static bool ChangeChatVisibility = false;

        public static void RemotingServerObjAbstract_Notification()
        {
        }

        static RemotingServerObjAbstract()
        {
            // Subscribing this empty handler keeps Ending non-null, so End can raise it without a
            // null check.
            Ending += new RemotingEvent(RemotingServerObjAbstract_Notification);
        }

        public static void InitLog(LogType type){
            Log.MyLogType = type;
        }

        public virtual int Test()
        {
            return 5;
        }

        public virtual int End()
        {
            Log.WriteFormatted(ClassName, "End has been called.");
            var newState = new NordeDor.ElviLio.Monitor.MonitorEventWksState();
            setMyState(newState);
            // Raised after the state reset, so handlers see the fresh state.
            Ending();
            return 0;
        }
        public abstract int setMyState(NordeDor.ElviLio.Monitor.MonitorEventWksState state);

        public virtual int GetProcId()
        {
            return Process.GetCurrentProcess().Id;
        }
    }
}
