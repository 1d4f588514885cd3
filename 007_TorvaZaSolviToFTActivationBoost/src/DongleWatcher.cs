/*
 * Subscribes to WMI instance events for Win32_USBControllerDevice. It raises DongleEvent when the
 * affected device's Dependent path contains a specific USB device ID prefix, and tells insertion
 * from removal by the event's class name. Start builds and starts the watcher, and Stop stops it.
 * Events are delivered by the watcher on its own thread, so DongleEvent handlers run off the
 * thread that called Start.
 */
using System;
using System.Management; // reference System.Management explicitly - requires .Net Framework 3.5 SP1 for release (file > add reference > .Net)


namespace TorvaZa.SolviTo.FTActivationBoost
{
    public class DongleWatcher
    {
        public event EventHandler<DongleEventArgs> DongleEvent;

        private ManagementEventWatcher watcher;
        private ITrace tracer;

        public DongleWatcher(ITrace tracer)
        {
            this.tracer = tracer;
        }

        public void Start()
        {
            ManagementScope scope = new ManagementScope(@"root\CIMV2");
            scope.Options.EnablePrivileges = true;
            try
            {
                WqlEventQuery query = new WqlEventQuery();
                //Notify of USB device change events ("__InstanceOperationEvent" for WMI __InstanceOperationEvent object)
                query.EventClassName = "__InstanceOperationEvent";

                //Watch for events in a 3 second timespan
                query.WithinInterval = new System.TimeSpan(0, 0, 3);

                //Querying on base WMI Win32_USBControllerDevice object returns both insertion and removal events; querying on Win32_PnPEntity is overkill
                query.Condition = "TargetInstance ISA 'Win32_USBControllerDevice' ";


                watcher = new ManagementEventWatcher(query);
                watcher.EventArrived += new EventArrivedEventHandler(UsbEventArrived);
                watcher.Start();
                tracer.Trace("Dongle watcher started");
            }
            catch (Exception e)
            {
                // Start failures are only traced, and watcher may stay null, which Stop tolerates.
                tracer.Trace("Dongle watcher start exception: {0}", e.Message);
            }
        }

        public void Stop()
        {
            if (watcher != null)
            {
                watcher.Stop();
            }
            tracer.Trace("Dongle watcher stopped");
        }

        private void UsbEventArrived(object sender, EventArrivedEventArgs e)
        {
            ManagementBaseObject ev = null;

            ev = e.NewEvent;

            if (ev == null)
            {
                return;
            }

            //Check if insertion event
            bool isInsertion = "__InstanceCreationEvent" == ev.ClassPath.ClassName;

            //Example: check that device that was inserted referenced HASP HL USB dongle
            bool isTarget = false;
            // TargetInstance holds the affected Win32_USBControllerDevice, and its Dependent
            // property is the object path of the attached device.
            ManagementBaseObject targetInstance = ev.Properties["TargetInstance"].Value as ManagementBaseObject;
            if (targetInstance != null)
            {
                string dependent = targetInstance.Properties["Dependent"].Value as string;
                if (dependent != null)
                {
                    // The pattern is matched against the escaped path text, where backslashes
                    // appear doubled. A match at index 0 is not counted.
                    isTarget = dependent.IndexOf(@"DeviceID=""USB\\HASP\\") > 0;
                }
            }

            if (isTarget)
            {
                // Any matching event whose class is not __InstanceCreationEvent, including a
                // modification event, is reported with isInsertion false.
                OnDongleChange(isInsertion);
            }
        }

        private void OnDongleChange(bool isInsertion)
        {
            tracer.Trace(isInsertion ? "Dongle insertion detected" : "Dongle removal detected");
            // With no subscribers, the event args are never built; the insertion or removal is
            // only traced.
            if (DongleEvent != null)
            {
                DongleEventArgs args = new DongleEventArgs(isInsertion);
                DongleEvent(this, args);
            }
        }
    }

    public class DongleEventArgs : EventArgs
    {
        private bool isInsertion;
        public bool IsInsertion
        {
            get
            {
                return isInsertion;
            }
        }
        public DongleEventArgs(bool isInsertion)
        {
            this.isInsertion = isInsertion;
        }
    }
}
