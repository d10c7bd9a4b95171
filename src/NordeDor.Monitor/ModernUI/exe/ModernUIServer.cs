using System;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor.Features.AeroPeek;
using NordeDor.Monitor.Features.AppBlock;
using NordeDor.Monitor.Features.UrlBlock;

namespace NordeDor.Monitor.ModernUI.exe
{
    /// <summary>
    /// Remoting object of fenvoRia (ipc://DySessModernApp/IDySvcModernApi.rem): applies the parts of
    /// the workstation state that need the student's session: the Start-screen blocker with the
    /// allowed app tiles, URL filtering in the browsers and the Aero Peek block.
    /// </summary>
    public class ModernUIServer : HostProcessServer
    {
        private static BlockerKeeper keeper;
        private static LegacyUrlController urlController = new LegacyUrlController("ModernUIServer");

        static ModernUIServer()
        {
            ClassName = "ModernUIServer";
        }

        public override int setMyState(MonitorEventWksState state)
        {
            int result = 0;
            try
            {
                myState = state;
                result = ApplyModernBlocking(state.oAppsList, state.nAppsRule);
                urlController.DoUrlFiltering(state.nUrlBFlag, state.oUrlBList ?? new URLWhiteList());
                if (state.bAeroPeek)
                    AeroPeekBlocker.Instance.Block();
                else
                    AeroPeekBlocker.Instance.Unblock();
            }
            catch (Exception e)
            {
                result = Errors.REMEX_APPMANAGER_SETSTATE;
                Log.WriteFormatted(ClassName, "Unexpected exception occured in setMyState");
                Log.WriteException(e, result);
            }
            return result;
        }

        /// <summary>
        /// Rule 1 blocks the listed apps, rule 2 all but the listed ones; rule 0, or rule 1 with an
        /// empty list, blocks nothing. The blocker's forms live on the host form's thread. A failure
        /// is logged and returned, and the rest of the state is still applied.
        /// </summary>
        private static int ApplyModernBlocking(ProgramList apps, int rule)
        {
            bool block = apps != null && apps.UseBlockModernApps &&
                (rule == 2 || (rule == 1 && apps.programs.Count > 0));
            if (block && !HasStartScreen)
            {
                Log.WriteFormatted(ClassName, "No Start screen on this system; Start-screen blocking is not needed.");
                return 0;
            }
            try
            {
                OnHostThread(() =>
                {
                    if (block)
                    {
                        if (keeper == null)
                            keeper = new BlockerKeeper();
                        keeper.setAllowedApplications(apps, rule);
                    }
                    else if (keeper != null)
                    {
                        keeper.EndBlocking();
                        keeper = null;
                    }
                });
                return 0;
            }
            catch (Exception e)
            {
                Log.WriteError(Errors.REMEX_APPMANAGER_STARTMODERNAPPBLK, "Could not apply the Start-screen blocking.");
                Log.WriteException(e);
                return Errors.REMEX_APPMANAGER_STARTMODERNAPPBLK;
            }
        }

        /// <summary>
        /// The Start screen and its app visibility service come with Windows 8 (NT 6.2).
        /// </summary>
        private static bool HasStartScreen
        {
            get { return Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version >= new Version(6, 2); }
        }

        private static void OnHostThread(MethodInvoker action)
        {
            Control hostForm = host as Control;
            if (hostForm != null && hostForm.InvokeRequired)
                hostForm.Invoke(action);
            else
                action();
        }
    }
}
