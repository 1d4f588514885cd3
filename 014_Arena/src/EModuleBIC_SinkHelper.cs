/*
 * Forwards the Changed callback of the EModuleBIC interface to an optional delegate; when no
 * delegate is attached, the call does nothing, and the cookie starts at zero.
 */
using System.Runtime.InteropServices;

namespace Arena
{
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public sealed class EModuleBIC_SinkHelper : EModuleBIC
  {
    public EModuleBIC_ChangedEventHandler m_ChangedDelegate;
    public int m_dwCookie;

    public void Changed()
    {
      if (this.m_ChangedDelegate == null)
        return;
      this.m_ChangedDelegate();
    }

    internal EModuleBIC_SinkHelper()
    {
      this.m_dwCookie = 0;
      this.m_ChangedDelegate = (EModuleBIC_ChangedEventHandler) null;
    }
  }
}
