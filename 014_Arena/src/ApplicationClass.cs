using System.Runtime.CompilerServices;

namespace Arena
{
    public partial class ApplicationClass
    {
        /// <summary>
        /// Status notifications of the application (run state, replication and simulation end), raised through
        /// the IArenaEvents connection point.
        /// </summary>
        public virtual extern event IArenaEvents_StatusNotificationEventHandler StatusNotification;
        public virtual extern Models Models { get; }
        public virtual extern Model ActiveModel { get; }
        public virtual extern int Version { get; }
        public virtual extern bool HasOptQuestLicense { get; }
    }
}
