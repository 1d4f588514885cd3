/*
 * Codes two wait kinds, point as 0 and line as 1, so an unset value means point.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("28B22689-546B-40C5-B3B7-5B885A6DC4FA")]
    public enum smWaitType
    {
        smWaitPoint = 0,
        smWaitLine = 1,
    }
}
