/*
 * Codes window styles with explicit values that skip 4 and 6 to 8 and are not declared in numeric
 * order, so a value must never be derived from a member's position.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("AE2820B8-65A2-4F55-9B74-C710EFF46AC3")]
    public enum smWindowStyleType
    {
        smWindowStyleHide = 0,
        smWindowStyleMaximize = 3,
        smWindowStyleMinimize = 2,
        smWindowStyleNormal = 1,
        smWindowStyleRestore = 9,
        smWindowStyleShow = 5,
    }
}
