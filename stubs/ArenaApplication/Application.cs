// Stand-in for the simulation program's automation server (ProgId "Arena.Application"). There is no simulation program
// here: this plain stand-in holds one open model (BankModel) that really runs, and answers the calls that the
// optimization front end makes: models, active model, version, the event filter, status notifications, and the
// answer that no licence of the optimization tool is installed. VB's GetObject("", "Arena.Application") makes a new
// instance each time, so the program's state (its open models) is shared by all instances.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace ArenaApplication
{
    [ProgId("Arena.Application"), ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public partial class Application : Arena.Application
    {
        private static readonly ModelList s_models = new ModelList();
        private static readonly List<Application> s_instances = new List<Application>();
        private static int s_eventMask = -1;

        public Application()
        {
            lock (s_instances) s_instances.Add(this);
            if (s_models.Count == 0)
                s_models.Add(new Model(new BankModel()));
        }

        public event Arena.IArenaEvents_StatusNotificationEventHandler StatusNotification;

        public Arena.Models Models { get { return s_models; } }

        public Arena.Model ActiveModel { get { return s_models.Count > 0 ? s_models.Item(s_models.Count) : null; } }

        public int Version { get { return 1400; } }

        /// <summary>The optimization tool's licence is never installed here, so the tool runs in its demo mode.</summary>
        public bool HasOptQuestLicense { get { return false; } }

        public void EventFilter(Arena.smEventFilterOption nOption, int nValue)
        {
            if ((int)nOption == 2) s_eventMask = nValue;
        }

        /// <summary>Raises StatusNotification on every instance that has handlers.</summary>
        internal static void Notify(int nType, int nInfo, string sText)
        {
            List<Application> all;
            lock (s_instances) all = new List<Application>(s_instances);
            foreach (Application app in all)
            {
                Arena.IArenaEvents_StatusNotificationEventHandler handler = app.StatusNotification;
                if (handler != null) handler(nType, nInfo, sText);
            }
        }

        void Arena.IArenaApp.EventFilter(Arena.smEventFilterOption nOption, int nValue) { EventFilter(nOption, nValue); }
        void Arena.IArenaApp.Activate() { }
        void Arena.IArenaApp.refresh() { }

        internal static Exception NotInStandIn()
        {
            return new NotSupportedException("This member of the simulation program is not part of its stand-in.");
        }
    }
}
