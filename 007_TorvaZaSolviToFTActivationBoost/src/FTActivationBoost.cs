/*
 * Runs the helper as a Windows service. OnStart gives the service handle to Win32Service, creates
 * and starts a BoostController, and then starts a timer that calls its PollDrives every ten
 * seconds. OnStop disposes that timer before it stops the controller, and a system shutdown takes
 * the same path.
 */
using System;
using System.ServiceProcess;
using System.Threading;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// The "SolviTo Activation Helper" service: runs the BoostController while the service runs, and
    /// polls for removable drives that come and go.
    /// </summary>
    internal class FTActivationBoost : ServiceBase
    {
        private const int DrivePollMilliseconds = 10 * 1000;
        private BoostController controller;
        private ITrace tracer;
        private Timer drivePollTimer;

        public FTActivationBoost(ITrace tracer)
        {
            this.tracer = tracer;
            this.ServiceName = "FTActivationBoost";
            this.CanStop = true;
            this.CanShutdown = true;
        }

        protected override void OnStart(string[] args)
        {
            try
            {
                // A failure here is only traced, so the controller still starts, just with no
                // handle for device notifications.
                Win32Service.ServiceHandle = this.ServiceHandle;
            }
            catch (Exception e)
            {
                tracer.Trace("no service handle for device notifications: {0}", e.Message);
            }
            controller = new BoostController(tracer);
            controller.OnStart();
            // The first tick comes after 10 s and then every 10 s. The callback runs on a
            // thread-pool thread.
            drivePollTimer = new Timer(delegate(object state) { controller.PollDrives(); }, null, DrivePollMilliseconds, DrivePollMilliseconds);
        }

        protected override void OnStop()
        {
            // Disposing the timer first stops new polls from being scheduled. A callback already
            // running is not waited for. The null checks cover a stop that follows a failed start.
            if (drivePollTimer != null)
            {
                drivePollTimer.Dispose();
                drivePollTimer = null;
            }
            if (controller != null)
            {
                controller.OnStop();
            }
        }

        protected override void OnShutdown()
        {
            OnStop();
        }
    }
}
