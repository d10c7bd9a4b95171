using System;
using System.Windows.Forms;
using NordeDor.Monitor;
using System.Threading;
using NordeDor.ElviLio.Monitor;

namespace MonitorInteraction
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            // Anything but exactly two arguments with this first value exits without opening the
            // window.
            if(args.Length != 2 || args[0] != "cassiusclay")
            {
                Console.Write("Processing.");
                // Fifteen half-second sleeps make this path last about 7.5 seconds.
                for(int i = 0; i < 15; i++)
                {
                    Thread.Sleep(500);
                    Console.Write(".");
                }
                Console.WriteLine("\nFinished.");
                return;
            }
            if (args[1] == "go")
            {
                Console.WriteLine("Make it happen");
                // Runs on a pool thread, so the message box and delay don't hold up the window
                // below.
                System.Threading.Tasks.Task t = new System.Threading.Tasks.Task(() => { MessageBox.Show("making it happen"); Thread.Sleep(2000);  InteractionServer serv = new InteractionServer(); serv.GetFileTransferResponse(new MonitorEventWksState(){ oFileTransfer = new MonitorFileTransfer("tester","test class", "this is app test", 100000) }); });
                t.Start(); 
            }
            else
            {
                // Throws FormatException unless the text is "true" or "false", ending before the
                // window opens.
                Boolean bool_stateFeed = Convert.ToBoolean(args[1]);
            }

            // Used to display controls with visual styles.
            Application.EnableVisualStyles();

            // Used to display text using the appropriate TextRenderer.
            Application.SetCompatibleTextRenderingDefault(false);

            Application.Run(new frmMonitorInteraction());
        }
    }
}
