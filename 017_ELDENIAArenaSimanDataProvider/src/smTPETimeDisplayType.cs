/*
 * Codes four time display choices, from 0 for nothing to 3 for seconds plus milliseconds, under a
 * fixed COM GUID.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("1A458151-0419-43FD-94B2-BEC75D80F029")]
    public enum smTPETimeDisplayType
    {
        smTPENothing = 0,
        smTPESeconds = 1,
        smTPEMilliseconds = 2,
        smTPESecondsAndMilliseconds = 3,
    }
}
