using System.ServiceProcess;

namespace NordeDor.Host.Interface
{
    /// <summary>
    /// The service "IntOnSrv" that runs the monitor on a student PC: the service control
    /// manager's start, stop, shutdown and custom commands go to ServiceInterface.
    /// </summary>
    public class IntOnSrv : ServiceBase
    {
        public IntOnSrv()
        {
            ServiceName = "IntOnSrv";
            CanStop = true;
            CanShutdown = true;
        }

        protected override void OnStart(string[] args)
        {
            ServiceInterface.DoStart();
        }

        protected override void OnStop()
        {
            ServiceInterface.DoStop();
        }

        protected override void OnShutdown()
        {
            ServiceInterface.DoShutdown();
        }

        protected override void OnCustomCommand(int command)
        {
            ServiceInterface.DoCustomCommand(command);
        }

        public static void Main()
        {
            ServiceBase.Run(new IntOnSrv());
        }
    }
}
