using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Events of IArenaEvents as .NET events, so a caller can handle StatusNotification of the application.
    /// </summary>
    [ComVisible(false), TypeLibType((short)0x10)]
    public interface IArenaEvents_Event
    {
        event IArenaEvents_StatusNotificationEventHandler StatusNotification;
    }
}
