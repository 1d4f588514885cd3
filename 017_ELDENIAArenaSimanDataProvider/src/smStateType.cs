/*
 * Numbers run states from 0 to 21 with no gaps and are declared in numeric order, while a COM GUID
 * fixes the type's identity for interop.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("1B9C8C8A-5D02-41E3-BD49-82C3D19E39E9")]
    public enum smStateType
    {
        /// <summary>
        /// Zero is the default for any unset field of this type, so such a field reads as model
        /// edit rather than as ready or any running state.
        /// </summary>
        smStateModelEdit = 0,
        smStateReady = 1,
        smStateCleared = 2,
        smStateInitializing = 3,
        smStateInitialized = 4,
        smStateChecking = 5,
        smStateWarning = 6,
        smStateError = 7,
        smStateUserInterrupt = 8,
        smStateCommandMode = 9,
        smStateStepComplete = 10,
        smStateReplicationComplete = 11,
        smStateRunComplete = 12,
        smStateRunning = 13,
        smStateStepping = 14,
        smStateFastForward = 15,
        smStateBreakOnTime = 16,
        smStateBreakOnModule = 17,
        smStateBreakOnEntity = 18,
        smStateBreakOnWatch = 19,
        smStatePlaybackStepComplete = 20,
        smStatePlaybackRunComplete = 21,
    }
}
