using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Monitor.Interfaces;

namespace NordeDor.Monitor.ModernUI.exe
{
    /// <summary>
    /// fenvoRia's hidden host form: serves ModernUIServer at ipc://DySessModernApp/IDySvcModernApi.rem
    /// and owns the thread the Start-screen blocker's forms run on; closes when the service ends it.
    /// </summary>
    public class frmModernUI : Form, INordeDorProcessServer
    {
        private IpcServerChannel srv;

        public frmModernUI()
        {
            this.Text = "Modern UI";
            this.Name = "frmModernUI";
            this.ClientSize = new Size(116, 30);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.ControlBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.Manual;
            ((INordeDorProcessServer)this).MoveFormAwayFromVisibleScreenArea();
            ((INordeDorProcessServer)this).StartIPC();
        }

        void INordeDorProcessServer.MoveFormAwayFromVisibleScreenArea()
        {
            this.Location = new Point(-9000, -9000);
            this.Visible = false;
        }

        void INordeDorProcessServer.StartIPC()
        {
            try
            {
                RemotingServerObjAbstract.InitLog(LogType.DYKNOWMODERN);
                RemotingServerObjAbstract.HostWindowHandle = this.Handle;
                RemotingServerObjAbstract.host = this;
                RemotingServerObjAbstract.Ending += new RemotingEvent(this.ModernUIServer_Ending);
                IDictionary channelDict = new Hashtable();
                channelDict["portName"] = "DySessModernApp";
                channelDict["authorizedGroup"] = "System";
                channelDict["exclusiveAddressUse"] = "False";
                Log.WriteFormatted("Server:", "Creating channel...");
                this.srv = new IpcServerChannel(channelDict, null);
                ChannelServices.RegisterChannel(this.srv, false);
                Log.WriteFormatted("Server:", "Registering object...");
                RemotingConfiguration.RegisterWellKnownServiceType(typeof(ModernUIServer), "IDySvcModernApi.rem", WellKnownObjectMode.Singleton);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        private void ModernUIServer_Ending()
        {
            // Queued before the channel goes: under Mono unregistering it aborts the thread End
            // arrived on, this one.
            this.BeginInvoke(new MethodInvoker(((INordeDorProcessServer)this).CloseThis));
            ((INordeDorProcessServer)this).StopIPC();
        }

        void INordeDorProcessServer.StopIPC()
        {
            Log.WriteFormatted("Server:", "Exiting.");
            try
            {
                ChannelServices.UnregisterChannel(this.srv);
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("Server:", "Error unregistering channel.");
                Log.WriteException(ex);
            }
        }

        void INordeDorProcessServer.CloseThis()
        {
            this.Close();
        }
    }
}
