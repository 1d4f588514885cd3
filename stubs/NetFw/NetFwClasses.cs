// Stand-in for the Windows Firewall type library's creatable classes: the manager and the policy (each reads the
// settings store when created) and the new-port and new-application objects the utility fills in before adding.
namespace NetFwPublicTypeLib
{
	public class NetFwMgrClass : INetFwMgr, INetFwPolicy
	{
		/// <summary>
		/// The store is read once, when the object is created, so this instance misses changes
		/// saved later by another instance; the real objects report the live firewall state.
		/// </summary>
		readonly FirewallStore m_store = FirewallStore.Load();

		public INetFwPolicy LocalPolicy { get { return this; } }

		public NET_FW_PROFILE_TYPE_ CurrentProfileType
		{
			get { return m_store.CurrentProfile == "Domain" ? NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN : NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD; }
		}

		public INetFwProfile CurrentProfile { get { return m_store.Find(m_store.CurrentProfile); } }

		public INetFwProfile GetProfileByType(NET_FW_PROFILE_TYPE_ profileType)
		{
			switch (profileType)
			{
				case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN: return m_store.Find("Domain");
				case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD: return m_store.Find("Standard");
				case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_CURRENT: return CurrentProfile;
			}
			throw new System.ArgumentException("Unknown profile type " + profileType);
		}
	}

	public class NetFwPolicy2Class : INetFwPolicy2
	{
		readonly FirewallStore m_store = FirewallStore.Load();

		public int CurrentProfileTypes
		{
			get
			{
				// Always sets the domain or private bit, so public never shows alone; the real
				// policy can report the public profile by itself.
				int types = m_store.CurrentProfile == "Domain" ? (int)NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_DOMAIN : (int)NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_PRIVATE;
				return m_store.PublicActive ? types | (int)NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_PUBLIC : types;
			}
		}

		static readonly string[] s_names = { "Domain", "Standard", "Public" };

		public void set_FirewallEnabled(NET_FW_PROFILE_TYPE2_ profileType, bool enabled)
		{
			for (int i = 0; i < 3; i++)
			{
				if (((int)profileType & (1 << i)) != 0)
					m_store.Find(s_names[i]).Enabled = enabled;
			}
			m_store.Save();
		}
	}

	public class NetFwOpenPortClass : NetFwOpenPort
	{
		public string Name { get; set; }
		public int Port { get; set; }
		public NET_FW_IP_PROTOCOL_ Protocol { get; set; } = NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_TCP;
		public NET_FW_SCOPE_ Scope { get; set; }
		public bool Enabled { get; set; } = true;
	}

	public class NetFwAuthorizedApplicationClass : NetFwAuthorizedApplication
	{
		public string Name { get; set; }
		public string ProcessImageFileName { get; set; }
		public NET_FW_SCOPE_ Scope { get; set; }
		public bool Enabled { get; set; } = true;
	}
}
