/*
 * Reads semicolon-separated path lists from fixed HKLM registry values and turns them into sets of
 * normalized paths. Three readers each target one value, GetAllLocalActivationPaths starts from
 * the client set and passes the other two sets to its Add, and all of them go through
 * GetLocalActivationPaths.
 */
using System;
using TorvaZa.SolviTo.FTActivationBoost;
using TorvaZa.SolviTo.EventViewer;

namespace TorvaZa.SolviTo.FTActivationBoost
{
static class PathUtil
{
    public static Set<String> GetClientLocalActivationPaths(IRegistryOp regOp, ITrace tracer)
    {
        return GetLocalActivationPaths(regOp, tracer, @"Software\FLEXlm License Manager", "FLEXSVR_LICENSE_FILE");
    }

    private static Set<String> GetHmmpfblubLocalActivationPaths(IRegistryOp regOp, ITrace tracer)
    {
        return GetLocalActivationPaths(regOp, tracer, @"Software\FLEXlm License Manager", "LM_LICENSE_FILE");
    }

    public static Set<String> GetServerLocalActivationPaths(IRegistryOp regOp, ITrace tracer)
    {
        return GetLocalActivationPaths(regOp, tracer, @"Software\FLEXlm License Manager\SolviTo Activation Service", "License");
    }

    public static Set<String> GetAllLocalActivationPaths(IRegistryOp regOp, ITrace tracer)
    {
        Set<String> result = GetClientLocalActivationPaths(regOp, tracer);

        result.Add(GetHmmpfblubLocalActivationPaths(regOp, tracer));
        result.Add(GetServerLocalActivationPaths(regOp, tracer));

        return result;
    }

    /// <summary>
    /// Only a read or parse failure is caught; it is traced and whatever was collected so far is
    /// returned, so an unreadable value yields an empty set.
    /// </summary>
    private static Set<String> GetLocalActivationPaths(IRegistryOp regOp, ITrace tracer, string regKey, string regValue)
    {
        char[] trimChars = { '\\', '.' }; // used by calls to the TrimEnd method in the loop
        Set<String> result = new Set<String>();

        string libraryList = "";
        string[] libraryPaths = { };
        try
        {
            libraryList = regOp.HKLMRead(regKey, regValue).ToString();
            libraryPaths = libraryList.Split(new char[] { ';' });

            string libraryPath;
            foreach (string lib in libraryPaths)
            {
                // Length is checked before trimming, so two-character entries are dropped.
                // Example: "c:\lic\;27000@srv;ab" yields only "C:\LIC".
                if (lib.Length > 2)
                {
                    libraryPath = lib.Trim().ToUpper().TrimEnd(trimChars);
                    // Entries containing '@' are left out of the result.
                    if (!libraryPath.Contains("@"))
                    {
                        result.Add(libraryPath);
                    }
                }
            }
        }
		catch (Exception e)
        {
				tracer.Trace("PathUtil: Exception reading {0} path: {1}", regValue, e.Message);
        }

		return result;
	}
}
}
