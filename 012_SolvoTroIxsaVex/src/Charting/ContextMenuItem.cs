/*
 * Context menu options, numbered from None at 0 through EnableFormContextMenu at 5.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum ContextMenuItem
    {
        None = 0,
        PropertyWindow,
        PropertyPages,
        Both,
        AlternateContextMenu,
        EnableFormContextMenu
    }
}
