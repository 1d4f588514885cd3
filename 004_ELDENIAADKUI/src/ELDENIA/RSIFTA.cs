/*
 * Wraps the native license calls in a process-wide singleton that keeps one successful checkout
 * per feature name in a dictionary. CheckOutJob calls the native checkout only for names it does
 * not already hold, records the result as a Job, and stores it only when the code is 0; later
 * calls for that name return the stored Job. CheckInJob releases one job and forgets it, and
 * CheckInAll does that for each held job with a non-zero handle. JobExists probes whether a
 * feature can be obtained without keeping it. Job carries the name, handle, serial number and
 * status code, and turns the code into a message.
 */
namespace ELDENIA
{
  using System;
  using ELDENIA.Flex;
  using System.Collections.Generic;

  /// <summary>
  /// This is a static checker used to make requests against the license server.
  /// </summary>
  public sealed class RSIFTA : MarshalByRefObject
  {
    /// <summary>
    /// Created on first use of the type; the private constructor keeps Inst the only instance.
    /// </summary>
    static RSIFTA m_inst = new RSIFTA();
    public static RSIFTA Inst
    {
      get { return m_inst; }
    }
    /// <summary>
    /// Keyed by feature name and holds only jobs whose checkout returned 0, so a failed name is
    /// tried again on the next CheckOutJob call.
    /// </summary>
    private Dictionary<string, Job> m_jobs;
    private RSIFTA()
    {
      m_jobs = new Dictionary<string, Job>();
    }

    public void CheckInAll()
    {
      // Iterates over a copy because CheckInJob removes entries from m_jobs, which would
      // invalidate enumeration of the live dictionary.
      foreach(KeyValuePair<string,Job> kvp in new List<KeyValuePair<string,Job>>(m_jobs))
      {
        // Jobs with a zero handle are skipped and stay in the dictionary.
        if(kvp.Value.Handle != IntPtr.Zero)
          CheckInJob(kvp.Value);
      }
    }

    /// <summary>
    /// Overridden method to set the value returned by MarshalByRefObject's 
    /// LifetimeServices property, to null. Details: Marshal-by-reference objects 
    /// have a lifetime service object. A sponsor queries the lifetime service 
    /// object for an initial lease time. 
    /// </summary>
    public override object InitializeLifetimeService()
    {
        // A null lease keeps a remoted instance alive for the life of its application domain,
        // instead of letting it expire after the default lease time.
        return null;
    }

    public void CheckInJob(Job job)
    {
      try
      {
        // Exceptions, such as a missing or unloadable library, are swallowed so the entry is still
        // removed below even when the native check-in fails.
        LM.CheckIn(job.Handle, job.Name, 0);
      }
      catch
      {
      }
      // Removal is by name; a name that is not present is ignored.
      m_jobs.Remove(job.Name);
    }

    public bool CheckOutJob(string jobName, out Job job)
    {
      //if it doesn't exist check it out
      if(!m_jobs.ContainsKey(jobName))
      {
        IntPtr jobHandle = IntPtr.Zero;
        int licenseType = 0;
        int serialNumber = -1;
        // Stays -1 when the call throws, which GetErrorDescription reports as a failed call to the
        // exported function.
        int error=-1;
        try
        {
          // The feature version is fixed at "1.0" and no exit callback is passed.
          error = LM.CheckOut(out jobHandle, jobName , "1.0",out serialNumber, 0, null, out licenseType, 1, 1 );
        }
        catch
        {
          error = -1;
        }
        // A Job is built even on failure so the caller can read its code; for example, code 11
        // yields a Job that is returned but not stored, and the method returns false.
        job = new Job(jobName, jobHandle, serialNumber, error);

        if(job.Error == 0)//error == 0 success
          m_jobs.Add(jobName, job);
      }
      else
      {
        // Already held: no native call is made, and the stored Job, whose code is always 0, is
        // returned, so the result is true.
        job = m_jobs[jobName];
      }

      return job.Error == 0;
    }

    public bool JobExists(string jobName)
    {
      if(!m_jobs.ContainsKey(jobName))
      {
        IntPtr jobHandle = IntPtr.Zero;
        int licenseType = 0;
        int serialNumber = -1;
        try
        {
          // Probe only: on success the license is checked straight back in. Code 11 also returns
          // true because the feature is known even though no seat is free. Any other code, or an
          // exception, falls through to false.
          int error = LM.CheckOut(out jobHandle, jobName , "1.0", out serialNumber, 0, null, out licenseType, 1, 1 );
          switch(error)
          {
            case 0: //success
            {
              LM.CheckIn(jobHandle, jobName, 0);
              return true;
            }
            case 11: //already reached max users
            {
              return true;
            }
          }
        }
        catch
        {
        }
        return false;
      }
      // A name already held through CheckOutJob counts as existing without a native call.
      return true;
    }
  }

  /// <summary>
  /// Result of one checkout attempt, fixed at construction; Error 0 means success and -1 means the
  /// native call threw.
  /// </summary>
  public class Job
  {
    // name
    public string Name { get; private set;}

    // handle
    public IntPtr Handle { get; private set; }

    // serial number
    public int Number { get; private set; }

    // was there an error
    public int Error { get; private set; }

    public Job(string name, IntPtr handle, int number, int error)
    {
      Name = name;
      Handle = handle;
      Number = number;
      Error = error;
    }

    /// <summary>
    /// Codes outside -1 to 47 leave only the prefix, so 48 returns "License activation check: "
    /// with nothing after it. Codes 10 and 17 produce the same text.
    /// </summary>
    public string GetErrorDescription()
    {
      string s = "License activation check: ";
      switch(this.Error)
      {
        case -1:
          s += "call to dll exported function failed";
          break;
        case 0:
          s += "all good";
          break;
        case 1:
          s += "indicates that a checkout has found a DEMO license - product must act accordingly";
          break;
        case 2:
          s += "unspecified checkout error";
          break;
        case 3 :
          s += "general unspecified error";
          break;
        case 4 :
          s += "error while creating a new job";
          break;
        case 5 :
          s += "bad argument passed into a Flex_ function";
          break;
        case 6 :
          s += "called a function that requires a job, but didn't pass in a job";
          break;
        case 7 :
          s += "failed to log a message with FTDiagnostics";
          break;
        case 8 :
          s += "can't make a WattLock key name from this FLEXlm feature name [deprecated]";
          break;
        case 9 :
          s += "can't find license file";
          break;
        case 10 :
          s += "can't connect to license server";
          break;
        case 11 :
          s += "already reached max users";
          break;
        case 12 :
          s += "feature name is not available";
          break;
        case 13 :
          s += "invalid host";
          break;
        case 14 :
          s += "feature has expired";
          break;
        case 15 :
          s += "no server lines in license file";
          break;
        case 16 :
          s += "can't find SERVER hostname";
          break;
        case 17 :
          s += "can't connect to license server";
          break;
        case 18 :
          s += "license server doesn't support this feature";
          break;
        case 19 :
          s += "license server busy - retry checkout";
          break;
        case 20 :
          s += "license file doesn't support this version";
          break;
        case 21 :
          s += "can't checkout this many instances of this feature";
          break;
        case 22 :
          s += "can't find an ethernet adaptor";
          break;
        case 23 :
          s += "can't read the license file";
          break;
        case 24 :
          s += "feature is not yet available  (current date < start date)";
          break;
        case 25 :
          s += "clock diff between client and server is too great";
          break;
        case 26 :
          s += "the user/host/display is excluded by the end-user options file";
          break;
        case 27 :
          s += "the user/host/display is not included by the end-user options file";
          break;
        case 28 :
          s += "server did not respond";
          break;
        case 29 :
          s += "poor network communications";
          break;
        case 30 :
          s += "no TCP/IP stack available";
          break;
        case 31 :
          s += "no licenses available to borrow";
          break;
        case 32 :
          s += "borrow not supported";
          break;
        case 33 :
          s += "server is older than client ";
          break;
        case 34 :
          s += "incorrect number of USERS/HOSTS included in end-user options file";
          break;
        case 35 :
          s += "end-user option MAX has been specified for this feature";
          break;
        case 36 :
          s += "clock has been set back";
          break;
        case 37 :
          s += "license file inconsistency between this client and the server";
          break;
        case 38 :
          s += "license server system is down";
          break;
        case 39 :
          s += "vendor daemon is down";
          break;
        case 40 :
          s += "all licenses are reserved for others";
          break;
        case 41 :
          s += "can't borrow that long";
          break;
        case 42 :
          s += "dongle not attached";
          break;
        case 43 :
          s += "vendor daemon can't handle more users";
          break;
        case 44 :
          s += "can't user terminal server client";
          break;
        case 45 :
          s += "dongle driver not installed";
          break;
        case 46 :
          s += "borrowed license has expired";
          break;
        case 47 :
          s += "bad license file encryption  ";
          break;
      }
      return s;
    }
  }
}
