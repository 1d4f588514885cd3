using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Event interface of ETemplatePI as .NET events; ETemplatePI has no events, so neither has this.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(ETemplatePI), typeof(ETemplatePI_EventProvider))]
    public interface ETemplatePI_Event
    {
    }
}
