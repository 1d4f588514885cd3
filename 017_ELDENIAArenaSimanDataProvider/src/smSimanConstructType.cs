/*
 * Gives each construct-type name a fixed integer code and marks the type with a COM GUID so that
 * interop clients see one stable identity. Members are listed by name rather than by value, so the
 * codes jump around the list. Anything that stores, compares or passes these codes depends on the
 * explicit numbers, not on declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [Guid("47214D0E-DC46-4589-9256-1FBFC6E9F65F")]
    public enum smSimanConstructType
    {
        /// <summary>
        /// Codes at 69 and below are spread with gaps, such as 14, 16, 30, 31, 40 and 58 to 66, so
        /// a loop from 1 to 69 will hit integers that have no name here.
        /// </summary>
        smSimanConstructActivityAreas = 57,
        /// <summary>
        /// Codes from 201 to 209 form a block apart from the rest, and no member uses 0, so
        /// default(smSimanConstructType) has no name.
        /// </summary>
        smSimanConstructAnalyst = 203,
        smSimanConstructArrivals = 1,
        smSimanConstructAttributes = 28,
        smSimanConstructBaseName = 205,
        smSimanConstructBlockages = 41,
        smSimanConstructCompany = 204,
        smSimanConstructContinuous = 2,
        smSimanConstructConveyors = 3,
        smSimanConstructCounters = 4,
        smSimanConstructCstats = 5,
        smSimanConstructDiscrete = 6,
        smSimanConstructDistances = 7,
        smSimanConstructDistributions = 8,
        smSimanConstructDstats = 9,
        smSimanConstructEntities = 36,
        smSimanConstructEvents = 10,
        smSimanConstructExpressions = 52,
        smSimanConstructFailures = 45,
        smSimanConstructFiles = 39,
        smSimanConstructFrequencies = 42,
        smSimanConstructInitialize = 11,
        smSimanConstructIntersections = 34,
        smSimanConstructLayouts = 36,
        smSimanConstructLevels = 49,
        smSimanConstructLinks = 35,
        smSimanConstructModDate = 208,
        smSimanConstructNetworks = 37,
        smSimanConstructNicknames = 44,
        smSimanConstructOutputs = 12,
        smSimanConstructParameters = 13,
        smSimanConstructProgramFile = 202,
        smSimanConstructProjectName = 206,
        smSimanConstructQueues = 25,
        smSimanConstructRankings = 15,
        smSimanConstructRates = 50,
        smSimanConstructRecipes = 48,
        smSimanConstructRedirects = 38,
        smSimanConstructRegulators = 68,
        smSimanConstructReportLines = 54,
        smSimanConstructReports = 53,
        smSimanConstructResources = 17,
        smSimanConstructRules = 18,
        smSimanConstructRunDate = 207,
        smSimanConstructSchedules = 33,
        smSimanConstructSeeds = 19,
        smSimanConstructSegments = 20,
        smSimanConstructSensors = 69,
        smSimanConstructSequences = 32,
        smSimanConstructSets = 47,
        smSimanConstructStateSets = 43,
        smSimanConstructStatics = 46,
        smSimanConstructStations = 27,
        smSimanConstructStorages = 26,
        smSimanConstructString = 209,
        smSimanConstructTables = 21,
        smSimanConstructTallies = 22,
        smSimanConstructTanks = 67,
        smSimanConstructTime = 201,
        smSimanConstructTrace = 23,
        smSimanConstructTransporters = 24,
        smSimanConstructVariables = 29
    }
}
