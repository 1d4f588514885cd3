/*
 * Codes time units from days as 0 down to seconds as 3, largest unit first, under a fixed COM
 * GUID.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("36C833C5-FC0E-46D5-BD05-6C3AE725AAF6")]
    public enum smTimeUnits
    {
        smDays = 0,
        smHours = 1,
        smMinutes = 2,
        smSeconds = 3,
    }
}
