/*
 * Wraps the Windows Firewall COM interfaces behind one shared object that is created on first use.
 * Nearly every member reads Profile, which builds a new firewall manager and returns either the
 * active profile or the one named by profileTypeRequested, so setting profileTypeRequested first
 * redirects later reads and writes. Turning the firewall on or off prefers INetFwPolicy2 and falls
 * back to the older profile object. Exception mode, ICMP flags, globally open ports and authorized
 * applications all go through that older profile. Single port or application lookups return null
 * when the COM lookup raises FileNotFoundException, and several setters and removals rethrow
 * failures wrapped in an Exception with a descriptive message.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using System.Security.Principal;
using System.Windows.Forms;

using NetFwPublicTypeLib;

namespace SolviTo.WFCU
{
    // This class must not be released; it must live throughout the lifetime of the WinForms.
    // The class is in charge of all FW communication and includes these capabilities and properties:
    // GlobalInstance; FirewallWritable; profileTypeRequested; FWMgr; bFirewallEnabled; PublicProfileIsActive;
    // bExceptionsNotAllowed; FirewallState; Profile; ProfileType; ICMPSettingsProperty;
    // GetICMPCommandSetting();SetICMPCommandSetting();GetOpenPort();GetOpenPorts();AddPort();RemovePort();
    // GetAuthorizedApp();AddAuthorizedApp();RemoveAuthorizedApp();GetAuthorizedApps();GetServices() 
    public class FWWrapper
    {
        /// <summary>
        /// Holds the single instance handed out by GlobalInstance; it stays null until the first
        /// access.
        /// </summary>
        private static FWWrapper               g_FWWrapper = null;
        /// <summary>
        /// Selects which profile Profile returns and which policy2 profile the bFirewallEnabled
        /// setter writes; the default, CURRENT, follows whatever profile the system reports as
        /// active.
        /// </summary>
        private NET_FW_PROFILE_TYPE_      m_profileTypeRequested = NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT;

        // Single shared instance of the firewall wrapper
        public static FWWrapper GlobalInstance
        {
            // Creates the instance on the first read and returns the same object afterwards; the
            // private constructor leaves this as the only way to obtain one.
            get
            {
                if(g_FWWrapper == null)
                {
                    g_FWWrapper = new FWWrapper();
                }
                return(g_FWWrapper);
            }
        }

        // Check if current user has sufficient permissions to do FW configuration
        public bool FirewallWritable
        {
            get
            {
                // Tests the identity of the running process against the built-in Administrators
                // role; nothing is cached, so each read repeats the check.
                WindowsIdentity     currWnid = WindowsIdentity.GetCurrent();
                WindowsPrincipal    prnp = new WindowsPrincipal(currWnid);

                // Allow configuration if the user is an administrator
                return(prnp.IsInRole(WindowsBuiltInRole.Administrator));
            }
        }

        // Read/Set the firewall profile to investigate
        public NET_FW_PROFILE_TYPE_ profileTypeRequested
        {
            get{return(m_profileTypeRequested); }
            set{m_profileTypeRequested = value; }
        }

        /// <summary>
        /// Empty: the only stored state is profileTypeRequested, and COM objects are created anew
        /// on each access.
        /// </summary>
        private FWWrapper()
        {
        }

        /// <summary>
        /// Builds a new firewall manager COM object on every read rather than keeping one, so each
        /// use of Profile or ProfileType sees the settings as they are at that moment; a creation
        /// failure surfaces as an Exception whose inner exception holds the COM error.
        /// </summary>
        public NetFwMgrClass FWMgr
        {
            get
            {
                NetFwMgrClass mgr = null;
                try
                {
                    mgr = new NetFwMgrClass();
                }
                catch(Exception ex)
                {
                    throw new Exception("Could not create NetFwMgrClass object.", ex);
                }
                return(mgr);
            }
        }

        public bool bFirewallEnabled
        {
            // The getter reads the enabled flag through the older profile interface, for the
            // profile chosen by profileTypeRequested.
            get{return(Profile.FirewallEnabled);}
            set
            {
                // A failure to create the policy2 object is swallowed, leaving FwPolicy2 null so
                // that the else branch below writes through Profile instead.
                INetFwPolicy2 FwPolicy2 = null;
                try
                {
                    FwPolicy2 = new NetFwPolicy2Class();
                }
                catch
                {}

                try
                {
                    if(FwPolicy2 != null)
                    {
                        // Firewall on/off through the policy2 interface
                        // Build a profile type
                        NET_FW_PROFILE_TYPE2_ profile = NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_PRIVATE;
                        // Maps the requested profile type to its policy2 counterpart, keeping
                        // PRIVATE for any requested value not listed; for example STANDARD becomes
                        // NET_FW_PROFILE2_PRIVATE (0x2) and DOMAIN becomes NET_FW_PROFILE2_DOMAIN
                        // (0x1).
                        switch(profileTypeRequested)
                        { 
                            case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT:
                                // CurrentProfileTypes is a bit mask and is cast as it stands, so
                                // with private and public both active the value 0x6 is passed on
                                // unchanged.
                                profile = (NET_FW_PROFILE_TYPE2_)FwPolicy2.CurrentProfileTypes;
                                break;
                            case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN:
                                profile = NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_DOMAIN;
                                break;
                            case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD:
                                profile = NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_PRIVATE;
                                break;
                        }
                        FwPolicy2.set_FirewallEnabled(profile, value);
                    }
                    else
                    {
                        // Firewall on/off through the older profile interface
                        Profile.FirewallEnabled = value;
                    }
                }
                catch(Exception ex)
                {
                    throw new Exception("Could not enable\\disable firewall.", ex);
                }
            }
        }

        public bool PublicProfileIsActive
        {
            get
            {
                // Firewall profile ID's
                // Domain NET_FW_PROFILE2_DOMAIN	0x00000001 
                // Private NET_FW_PROFILE2_PRIVATE	0x00000002 
                // Public NET_FW_PROFILE2_PUBLIC	0x00000004 

                // Test to see if the public profile is among the active profiles
                bool bActive = false;
                // Returns false both when the public bit is clear and when the policy2 object
                // cannot be created or read, since the catch swallows every failure; for example a
                // mask of 0x6 gives 0x6 & 0x4 = 0x4, so true, while 0x3 gives 0, so false.
                INetFwPolicy2 FwPolicy2 = null;
                try
                {
                    FwPolicy2 = new NetFwPolicy2Class();
                    int lCurrent = FwPolicy2.CurrentProfileTypes;

                    // Use current profile types
                    if((lCurrent & (int)NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_PUBLIC) > 0)
                        bActive = true;
                }
                catch
                {}

                return(bActive);
            }
        }

        public bool bExceptionsNotAllowed
        {
            // Reads and writes the block-all-exceptions flag on the requested profile; a failed
            // write is rethrown wrapped with a message.
            get{return(Profile.ExceptionsNotAllowed);}
            set
            {
                try
                {
                    Profile.ExceptionsNotAllowed = value;
                }
                catch(Exception ex)
                {
                    throw new Exception("Could not change firewall exceptions not allowed state.", ex);
                }
            }
        }

        public FWState FirewallState
        {
            get
            {
                FWState state;

                // Folds the two flags into three states: the firewall flag decides Off, and only
                // when it is on does the exceptions flag choose between the two On states.
                if(bFirewallEnabled && bExceptionsNotAllowed)
                {
                    state = FWState.OnWithoutExceptions;
                }   
                else if (bFirewallEnabled && !bExceptionsNotAllowed)
                {
                    state = FWState.OnWithExceptions;
                }
                else // !bFirewallEnabled
                {
                    // A disabled firewall reports Off whatever the exceptions flag holds.
                    state = FWState.Off;
                }   

                return(state);
            }
            set
            {
                // Sets the firewall flag through bFirewallEnabled, so the policy2 path applies,
                // but writes the exceptions flag straight to Profile, so a failure there is not
                // wrapped the way the bExceptionsNotAllowed setter wraps it.
                if(FWState.OnWithoutExceptions == value)
                {
                    this.bFirewallEnabled     = true;
                    Profile.ExceptionsNotAllowed = true;
                }
                else if (FWState.OnWithExceptions == value)
                {
                    this.bFirewallEnabled = true;
                    Profile.ExceptionsNotAllowed = false;
                }
                else // FWState.Off == value
                {
                    // Any value that is not one of the two On states lands here and also clears
                    // ExceptionsNotAllowed, so a later switch back on starts with exceptions
                    // allowed.
                    this.bFirewallEnabled = false;
                    Profile.ExceptionsNotAllowed = false;
                }
            }
        }

        public INetFwProfile Profile
        {
            get
            {
                INetFwProfile    profile;

                // Each read goes through a fresh FWMgr, so the returned profile reflects
                // profileTypeRequested at the moment of the call; CURRENT uses the active profile,
                // and any other value is looked up by type.
                if(profileTypeRequested == NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT)
                {
                    profile = this.FWMgr.LocalPolicy.CurrentProfile;
                }
                else
                {
                    profile = this.FWMgr.LocalPolicy.GetProfileByType(profileTypeRequested);
                }
                return(profile);
            }
        }
    
        public NET_FW_PROFILE_TYPE_ ProfileType
        {
            // Reports the system's current profile type from a new manager and ignores
            // profileTypeRequested.
            get{return(FWMgr.CurrentProfileType); }
        }

        public ICMPSettings ICMPSettingsProperty
        {
            get
            {
                INetFwIcmpSettings icmpSettings = Profile.IcmpSettings;

                // Copies the ten ICMP flags of the requested profile into a detached ICMPSettings
                // value; changing its fields does not reach the firewall until the value is
                // assigned back through the setter.
                ICMPSettings icmpSettingsInfo = new ICMPSettings();            
                icmpSettingsInfo.m_bAllowInboundEchoRequest         = icmpSettings.AllowInboundEchoRequest;
                icmpSettingsInfo.m_bAllowInboundMaskRequest         = icmpSettings.AllowInboundMaskRequest;
                icmpSettingsInfo.m_bAllowInboundRouterRequest       = icmpSettings.AllowInboundRouterRequest;
                // The ICMPSettings field without the word Request carries the firewall's
                // AllowInboundTimestampRequest flag, in both the getter and the setter.
                icmpSettingsInfo.m_bAllowInboundTimestamp           = icmpSettings.AllowInboundTimestampRequest;
                icmpSettingsInfo.m_bAllowOutboundDestinationUnreachable = icmpSettings.AllowOutboundDestinationUnreachable;
                icmpSettingsInfo.m_bAllowOutboundPacketTooBig       = icmpSettings.AllowOutboundPacketTooBig;
                icmpSettingsInfo.m_bAllowOutboundParameterProblem   = icmpSettings.AllowOutboundParameterProblem;
                icmpSettingsInfo.m_bAllowOutboundSourceQuench       = icmpSettings.AllowOutboundSourceQuench;
                icmpSettingsInfo.m_bAllowOutboundTimeExceeded       = icmpSettings.AllowOutboundTimeExceeded; 
                icmpSettingsInfo.m_bAllowRedirect                   = icmpSettings.AllowRedirect;
                return(icmpSettingsInfo);
            }
            set
            {
                // Writes all ten flags in order; if one assignment throws, the ones before it stay
                // written and the failure is rethrown wrapped.
                try
                {
                    INetFwIcmpSettings icmpSettings = Profile.IcmpSettings;

                    icmpSettings.AllowInboundEchoRequest            = value.m_bAllowInboundEchoRequest;
                    icmpSettings.AllowInboundMaskRequest            = value.m_bAllowInboundMaskRequest;
                    icmpSettings.AllowInboundRouterRequest          = value.m_bAllowInboundRouterRequest;
                    icmpSettings.AllowInboundTimestampRequest       = value.m_bAllowInboundTimestamp;
                    icmpSettings.AllowOutboundDestinationUnreachable= value.m_bAllowOutboundDestinationUnreachable;
                    icmpSettings.AllowOutboundPacketTooBig          = value.m_bAllowOutboundPacketTooBig;
                    icmpSettings.AllowOutboundParameterProblem      = value.m_bAllowOutboundParameterProblem;
                    icmpSettings.AllowOutboundSourceQuench          = value.m_bAllowOutboundSourceQuench;
                    icmpSettings.AllowOutboundTimeExceeded          = value.m_bAllowOutboundTimeExceeded; 
                    icmpSettings.AllowRedirect                      = value.m_bAllowRedirect;
                }
                catch(Exception ex)
                {
                    throw new Exception("Could not change firewall Icmp setting.", ex);
                }
            }
        }

        /// <summary>
        /// Returns the named ICMP flag of the requested profile. Names must match exactly,
        /// including the space in "Time Exceeded" and the spelling "PacketToBig"; any other string
        /// returns false, the same as a disabled flag. Each branch reads Profile, which creates a
        /// new firewall manager.
        /// </summary>
        public bool GetICMPCommandSetting(string sICMP)
        {
            bool bReturnVal=false;
            if(sICMP == "Echo")
            {
                bReturnVal = Profile.IcmpSettings.AllowInboundEchoRequest;
            }
            else if(sICMP == "SourceQuench")
            {
                bReturnVal = Profile.IcmpSettings.AllowOutboundSourceQuench;
            }
            else if(sICMP == "Redirect")
            {
                bReturnVal = Profile.IcmpSettings.AllowRedirect;
            }
            else if(sICMP == "DestinationUnreachable")
            {
                bReturnVal = Profile.IcmpSettings.AllowOutboundDestinationUnreachable;
            }
            else if(sICMP == "RouterRequest")
            {
                bReturnVal = Profile.IcmpSettings.AllowInboundRouterRequest;
            }
            else if(sICMP == "Time Exceeded")
            {
                bReturnVal = Profile.IcmpSettings.AllowOutboundTimeExceeded;
            }
            else if(sICMP == "ParameterProblem")
            {
                bReturnVal = Profile.IcmpSettings.AllowOutboundParameterProblem;
            }
            else if(sICMP == "MaskRequest")
            {
                bReturnVal = Profile.IcmpSettings.AllowInboundMaskRequest;
            }
            else if(sICMP == "TimestampRequest")
            {
                bReturnVal = Profile.IcmpSettings.AllowInboundTimestampRequest;
            }
            else if(sICMP == "PacketToBig")
            {
                bReturnVal = Profile.IcmpSettings.AllowOutboundPacketTooBig;
            }
            return(bReturnVal);
        }

        /// <summary>
        /// Writes the named ICMP flag and returns true when the name is one of the same ten that
        /// GetICMPCommandSetting and ValidICMP in FormChangesFile accept; an unknown name changes
        /// nothing and returns false.
        /// </summary>
        public bool SetICMPCommandSetting(string sICMP,bool bValue)
        {
            bool bReturnVal=false;
            if(sICMP == "Echo")
            {
                Profile.IcmpSettings.AllowInboundEchoRequest = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "SourceQuench")
            {
                Profile.IcmpSettings.AllowOutboundSourceQuench = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "Redirect")
            {
                Profile.IcmpSettings.AllowRedirect = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "DestinationUnreachable")
            {
                Profile.IcmpSettings.AllowOutboundDestinationUnreachable = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "RouterRequest")
            {
                Profile.IcmpSettings.AllowInboundRouterRequest = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "Time Exceeded")
            {
                Profile.IcmpSettings.AllowOutboundTimeExceeded = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "ParameterProblem")
            {
                Profile.IcmpSettings.AllowOutboundParameterProblem = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "MaskRequest")
            {
                Profile.IcmpSettings.AllowInboundMaskRequest = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "TimestampRequest")
            {
                Profile.IcmpSettings.AllowInboundTimestampRequest = bValue;
                bReturnVal = true;
            }
            else if(sICMP == "PacketToBig")
            {
                Profile.IcmpSettings.AllowOutboundPacketTooBig = bValue;
                bReturnVal = true;
            }
            return(bReturnVal);
        }

        /// <summary>
        /// Looks up a globally open port of the requested profile by number and protocol. A
        /// FileNotFoundException from the lookup is traced and gives a null return, which
        /// FormChangesFile treats as an absent port; any other exception is rethrown.
        /// </summary>
        public INetFwOpenPort GetOpenPort(int portNumber, NET_FW_IP_PROTOCOL_ ipProtocol)
        {
            INetFwOpenPort port = null;
            try
            {
                port = Profile.GloballyOpenPorts.Item(portNumber, ipProtocol);
            }
            catch( FileNotFoundException fNFE )
            {
                Trace.WriteLine( "Exception: {0}", fNFE.ToString());
            }
            catch( Exception  ex )
            {
                throw ex;
            }
            return(port);
        }

        /// <summary>
        /// Collects the requested profile's globally open ports keyed by port number followed by
        /// the protocol enum name.
        /// </summary>
        public SortedList GetOpenPorts()
        {
            SortedList                    sl = new SortedList();
            INetFwOpenPorts               openPorts = Profile.GloballyOpenPorts;
			foreach( NetFwOpenPort port in openPorts)
			{
				// For example, port 80 over TCP gives the key "80NET_FW_IP_PROTOCOL_TCP"; keys
				// sort as strings, so a key for port 1000 comes before the one for port 80.
				string t = port.Port.ToString() + port.Protocol.ToString();
				// SortedList.Add throws ArgumentException on a duplicate key, so two entries with
				// the same port and protocol make this method fail.
				sl.Add(t, port);
			}
            return(sl);
        }

        /// <summary>
        /// Enables or disables an existing port entry, or creates one; localOnly picks the
        /// local-subnet scope, otherwise all addresses apply.
        /// </summary>
        public void AddPort(bool enabled, bool localOnly, string portName, int portNumber, NET_FW_IP_PROTOCOL_ protocol)
        {
            NET_FW_SCOPE_ scope;
            if(localOnly)
                scope = NET_FW_SCOPE_.NET_FW_SCOPE_LOCAL_SUBNET;
            else
                scope = NET_FW_SCOPE_.NET_FW_SCOPE_ALL;

            try
            {
                bool bPortFound = false;

                // search through all the services to find the service involved in blocking.
                INetFwProfile profile = Profile;
                // The search covers only ports listed under the profile's services. The first
                // match is updated in place and keeps its existing name. Only when no service
                // holds the port is a new globally open port named portName added to the profile.
                foreach(INetFwService service in profile.Services)
                {
					INetFwOpenPorts openPorts = null;

					// We need to look through all the services to find the service involved in blocking.
					try
					{
						// Services whose port list cannot be read are skipped rather than ending
						// the search.
						openPorts = service.GloballyOpenPorts;
					}
					catch (Exception)
					{
						// Skip services whose ports cannot be read.
						continue;
					}
					
					foreach (INetFwOpenPort openPort in openPorts)
					{
						// Matching needs both the number and the protocol, so TCP 53 does not
						// match an entry for UDP 53.
						if ((openPort.Port == portNumber) && (openPort.Protocol == protocol))
						{
							openPort.Enabled = enabled;
							openPort.Scope = scope;
							bPortFound = true;
							break;
						}
					}

                    if(bPortFound)
                        break;
                }

                // port number not found so make one
                if (!bPortFound)
                {
                    // The new port object takes all five given values and is added to the same
                    // profile instance read above.
                    NetFwOpenPortClass portClass = new NetFwOpenPortClass();
                    portClass.Enabled = enabled;
                    portClass.Scope = scope;
                    portClass.Name = portName;
                    portClass.Port = portNumber;
                    portClass.Protocol = protocol;
                    profile.GloballyOpenPorts.Add(portClass);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        
        /// <summary>
        /// Removal is keyed by number and protocol; any failure is rethrown with a message naming
        /// the port number but not the protocol.
        /// </summary>
        public void RemovePort(int portNumber, NET_FW_IP_PROTOCOL_ protocol)
        {
            try 
            {
                INetFwProfile profile = Profile;
                profile.GloballyOpenPorts.Remove(portNumber, protocol);
            }
            catch(Exception ex)
            {
                string exceptionString = "Couldn't remove " + portNumber + " from list of globally open ports.";
                Exception eNew = new Exception(exceptionString, ex);
                throw eNew;
            }
        }

        /// <summary>
        /// Looks up an authorized application by its image path; as with GetOpenPort, a
        /// FileNotFoundException is traced and yields null, and any other exception is rethrown.
        /// </summary>
        public INetFwAuthorizedApplication GetAuthorizedApp(string imageName)
        {
            INetFwAuthorizedApplication app = null;
            try
            {
                app = Profile.AuthorizedApplications.Item(imageName);
            }
            catch(FileNotFoundException fNFE)
            {
                Trace.WriteLine(fNFE.Message);
            }
            catch(Exception ex)
            {
                throw ex;
            }             
            return(app);
        }

        /// <summary>
        /// Builds a list of the requested profile's authorized applications keyed by image path.
        /// </summary>
        public SortedList GetAuthorizedApps()
        {
            SortedList                          sl = new SortedList();
            INetFwAuthorizedApplications        auths;
            try
            {
                auths = Profile.AuthorizedApplications;
            }
            catch
            {
                // If the application collection cannot be read, an empty list is returned instead
                // of an exception.
                return(sl);
            }

            int                                 iCount = auths.Count;
            foreach(NetFwAuthorizedApplication authApp in auths)
            {
                string name = authApp.ProcessImageFileName;
                // Only the first entry for each path is kept, so repeated paths do not make
                // SortedList.Add throw; keys go through the default comparer, so paths differing
                // only in letter case count as different keys.
                if(!sl.ContainsKey(name))
                {
                    sl.Add(name, authApp);
                }
            }
            return(sl);
        }

        /// <summary>
        /// Adds an application entry to the requested profile, using the NET_FW_SCOPE_ value passed
        /// as localSubnetOnly unchanged as its scope. Profile is read before the try, so a failure
        /// to reach the firewall propagates from that read directly.
        /// </summary>
        public void AddAuthorizedApp(string name, string imageName, bool enabled, NET_FW_SCOPE_ localSubnetOnly)
        {
            INetFwProfile profile = Profile;

            try
            {
                NetFwAuthorizedApplicationClass appClass = new NetFwAuthorizedApplicationClass();
                appClass.Enabled = enabled;
                appClass.Scope = localSubnetOnly;
                appClass.Name = name;
                appClass.ProcessImageFileName = imageName;
                profile.AuthorizedApplications.Add(appClass);
            }
            catch(Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Removes an application from the requested profile by image path; a failed removal is
        /// traced and rethrown wrapped with the message built below.
        /// </summary>
        public void RemoveAuthorizedApp(string imageName)
        {
            INetFwProfile profile = Profile;
            try
            {
                profile.AuthorizedApplications.Remove(imageName);
            }
            catch(Exception ex)
            {
                // The message names the type followed by the file name after the last backslash.
                // For example, "C:\a\b.exe" gives "SolviTo.WFCU.FWWrapperb.exe". With no
                // backslash, LastIndexOf returns -1, nothing is removed, and the whole name is
                // kept.
                string failure = imageName;
                if(imageName != null)
                {
                    int lastIndex = failure.LastIndexOf("\\");
                    failure = this.GetType() + failure.Remove(0, lastIndex + 1);
                }
                string exceptionString = "Couldn't remove " + failure + " from list of authorized applications.";
                Trace.WriteLine(exceptionString);
                Exception eNew = new Exception(exceptionString, ex);
                throw eNew;
            }
        }
        
        /// <summary>
        /// Copies the requested profile's services into an ArrayList, so callers can count and
        /// index them without enumerating the COM collection again.
        /// </summary>
        public ArrayList GetServices()
        {
            ArrayList services = new ArrayList();
            INetFwServices svcs = Profile.Services;

            foreach(INetFwService service in svcs)
            {
                services.Add(service);
            }
            return(services);
        }        
    }
}
