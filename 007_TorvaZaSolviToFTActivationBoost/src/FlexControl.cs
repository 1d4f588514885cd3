using System;
using System.ServiceProcess;
using System.IO;
using System.Diagnostics;
using System.Threading;
using TorvaZa.SolviTo.FTActivationBoost;
using TorvaZa.SolviTo.EventViewer;
using System.Reflection;

namespace TorvaZa.SolviTo.FTActivationBoost
{
internal class FlexControl : IFlexControl
{
    private const string FTAServiceName = "SolviTo Activation Service";
    private ITrace tracer;
    private Broadcast broadcast;

    // for lazy loop support:
    private InactivityTimer inactivityTimer;

    // for rationed rereads:
    private bool refreshPending;
    /// <summary>
    /// In minutes: a reread earlier than this after the last one is deferred to the timer.
    /// </summary>
    private int refreshInterval = 1;

    private Timer refreshTimer;
    private TimerCallback timerDelegate;
    private DateTime lastRefresh = new DateTime();
    /// <summary>
    /// Delay of a deferred reread in milliseconds; with the 1 minute interval, a reread requested
    /// 10 seconds after the last one runs about 60 seconds later.
    /// </summary>
    private int timerRefreshInterval = 60 * 1000; // 60 seconds
    private object lockObj = new object();

    public FlexControl(ITrace tracer, Broadcast broadcast)
    {
        this.tracer = tracer;
        this.broadcast = broadcast;
        this.timerDelegate = new TimerCallback(TimerRefresh);
        // Period -1 keeps the timer idle until RationedReread arms it once through Change.
        this.refreshTimer = new Timer(timerDelegate, null, -1, -1); // create Timer, but don't start it
        // Each LazyReread resets this 5 second timer, so a burst of changes gives one reread about
        // 5 seconds after the last change.
        this.inactivityTimer = new InactivityTimer(5 * 1000, InactivityTimer_Elapsed, tracer);
    }

    private void Start(ServiceController sc)
    {
	    try
	    {
		    sc.Start();
	    }
	    catch (Exception e)
	    {
		    // Service control errors often wrap the real cause, so the inner message is logged
		    // when there is one.
		    string msg;
		    if (e.InnerException != null)
		    {
			    msg = e.InnerException.Message;
		    }
		    else
		    {
			    msg = e.Message;
		    }
		    tracer.Trace("FlexControl.Start exception: {0}", msg);
	    }
    }

    public void Start()
    {
        tracer.Trace("FlexControl.Start starting lmgrd via SCM");
        using (ServiceController sc = new ServiceController(FTAServiceName))
        {
		    Start(sc);
	    }
    }

    private void Stop(ServiceController sc)
    {
	    try
	    {
		    sc.Stop();
	    }
	    catch (Exception e)
	    {
		    string msg;
		    if (e.InnerException != null)
		    {
			    msg = e.InnerException.Message;
		    }
		    else
		    {
			    msg = e.Message;
		    }
		    tracer.Trace("FlexControl.Stop exception: {0}", msg);
	    }
    }

    public void Stop()
    {
        inactivityTimer.Stop();

        tracer.Trace("FlexControl.Stop starting lmgrd via SCM");
        using (ServiceController sc = new ServiceController(FTAServiceName))
        {
		    Stop(sc);
	    }
    }

    public void Restart()
    {
        inactivityTimer.Stop();
        tracer.Trace("FlexControl.Restart called");
        using (ServiceController sc = new ServiceController(FTAServiceName))
        {
            // Stop returns before the service has finished stopping, and Start fails while it is
            // still stopping, so the wait is needed. The wait has no timeout, so it is skipped when
            // a failed Stop leaves the service running.
            Stop(sc);
            //wait till FTA service stop.
            sc.Refresh();
            if (sc.Status != ServiceControllerStatus.Running)
            {
                sc.WaitForStatus(ServiceControllerStatus.Stopped);
            }

            Start(sc);
        }
    }

    public void Reread()
    {
        RationedReread();
    }

    public void LazyReread()
    {
        inactivityTimer.Reset();
    }

    private void InactivityTimer_Elapsed(object sender, EventArgs e)
    {
        RationedReread();
    }


    private string GetFullFilePath(string exeName)
    {
        // Looks first beside this assembly and otherwise in its parent folder; if the exe is in
        // neither, the parent path is returned anyway and the run fails later.
        string result = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        if (!File.Exists(Path.Combine(result, exeName)))
	    {
            // the Executing Assembly's file is in the parent directory, as the Flexnet services's exe and license file.
            result = Directory.GetParent(result).ToString();
	    }
        result = Path.Combine(result, exeName);

        tracer.Trace(result);
        return result;
    }

    private void ImmediateReread()
    {
        string fileName = GetFullFilePath(@"lmreread.exe");
        string parameters = "-vendor flexsvr";

        Runner runner = new Runner();
        string result = "";

        try
        {
            broadcast.RereadStarted();
            // Waits up to 5 seconds for lmreread; any failure is only logged, so callers never see
            // a reread error.
            runner.Run(fileName, parameters, 5*1000, out result); // ok to wait for lmreread to finish
        }
        catch (Exception e)
        {
            tracer.Trace("Error shelling lmreread: {0}", e.Message);
        }

        tracer.Trace(result);
    }

    // Method: RationedReread
    //  If time is available, reread immediately.
    //  When not available, the current event is recorded as a "refreshPending", and the TimerRefresh method is called at some later time.
    private void RationedReread()
    {
        // Only the Minutes and Seconds parts are shown, so gaps of an hour or more look short in
        // the log.
        tracer.Trace("FlexControl.RationedReread [min:sec] since last refresh: {0}:{1:D2}", DateTime.Now.Subtract(lastRefresh).Minutes, DateTime.Now.Subtract(lastRefresh).Seconds);

        // Ignore new events while refresh is "pending" & timer not yet expired/disposed
        if (!refreshPending)
        {
            // If we've exceeded the rationing interval, refresh immediately
            if (DateTime.Now.Subtract(lastRefresh) >= TimeSpan.FromMinutes(refreshInterval))
            {
                lock (lockObj)
                {
                    // The time is stamped before the reread, so a slow or failing reread still
                    // counts against the rationing interval.
                    lastRefresh = DateTime.Now;
                }
                try
                {
                    tracer.Trace("FlexControl.RationedReread calling Reread");
                    ImmediateReread();
                }
                catch (Exception e)
                {
                    tracer.Trace("FlexControl.RationedReread caught exception: " + e.Message);
                }
            }
            // Otherwise, schedule an alarm
            else
            {
                if (!refreshPending)
                {
                    lock (lockObj)
                    {
                        refreshPending = true;
                        refreshTimer.Change(timerRefreshInterval, -1); // start the timer; don't repeat
                    }
                }
            }
        }
    }

    // Method: TimerRefresh (needed by Timer in RationedReread)
    private void TimerRefresh(object stateInfo)
    {
        // The finally block always clears the pending flag and resets the time, so even a failed
        // deferred reread starts a new rationing interval.
        try
        {
            if (refreshPending)
            {
                tracer.Trace("FlexControl.TimerRefresh calling Reread");
                tracer.Trace("FlexControl.TimerRefresh seconds since last refresh: " + DateTime.Now.Subtract(lastRefresh).Seconds);
                ImmediateReread(); 
            }
        }
        catch (Exception e)
        {
            tracer.Trace("FlexControl.TimerRefresh caught exception: " + e.Message);
        }
        finally
        {
            lock (lockObj)
            {
                refreshPending = false;
                lastRefresh = DateTime.Now;
            }
        }
    }

}
}
