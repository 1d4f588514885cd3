using System;
using System.IO;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Makes the licence server reread when licence files appear, change or go in the local
    /// activation folders of the FLEXnet search paths.
    /// </summary>
    class AutoServerRefresher
    {
        private IFlexControl flexControl;
        private ITrace tracer;
        private FileWatcher watcher;

        public AutoServerRefresher(IFlexControl flexControl, ITrace tracer)
        {
            this.flexControl = flexControl;
            this.tracer = tracer;
        }

        public void Start()
        {
            Set<String> paths = PathUtil.GetAllLocalActivationPaths(new RegistryOp(), tracer);
            watcher = new FileWatcher(paths, "*.lic", LicenseFileChanged, tracer);
            tracer.Trace("AutoServerRefresher started");
        }

        public void Stop()
        {
            if (watcher != null)
            {
                watcher.Dispose();
                watcher = null;
            }
            tracer.Trace("AutoServerRefresher stopped");
        }

        private void LicenseFileChanged(object sender, FileSystemEventArgs e)
        {
            tracer.Trace("AutoServerRefresher saw \"{0}\" change", e.FullPath);
            flexControl.LazyReread();
        }
    }
}
