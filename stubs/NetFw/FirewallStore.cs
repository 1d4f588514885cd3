// Stand-in for the Windows Firewall's settings store: the profiles (Domain, Standard, Public) with their state,
// ICMP settings, globally open ports, authorized applications and services, kept as XML in the file named by the
// environment variable NETFW_STANDIN_STATE (else NetFwStandIn\firewall.xml in the local application data folder).
// Every object a manager hands out reads this store, and every change writes it back, so changes can be read back.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace NetFwPublicTypeLib
{
	/// <summary>
	/// Nothing here reaches the system firewall: a change only rewrites the state file, while the
	/// Windows Firewall applies a changed profile, port, application or ICMP setting to network
	/// traffic at once.
	/// </summary>
	[XmlRoot("Firewall")]
	public class FirewallStore
	{
		[XmlAttribute] public string CurrentProfile = "Standard";
		[XmlAttribute] public bool PublicActive;
		[XmlElement("Profile")] public List<ProfileState> Profiles = new List<ProfileState>();

		public static string StatePath
		{
			get
			{
				string path = Environment.GetEnvironmentVariable("NETFW_STANDIN_STATE");
				if (string.IsNullOrEmpty(path))
					path = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "NetFwStandIn"), "firewall.xml");
				return path;
			}
		}

		internal static FirewallStore Load()
		{
			FirewallStore store;
			string path = StatePath;
			if (File.Exists(path))
			{
				using (FileStream fs = File.OpenRead(path))
					store = (FirewallStore)new XmlSerializer(typeof(FirewallStore)).Deserialize(fs);
			}
			else
				store = new FirewallStore();
			foreach (string type in new string[] { "Domain", "Standard", "Public" })
			{
				if (store.Find(type) == null)
					store.Profiles.Add(new ProfileState { Type = type, Enabled = true });
			}
			foreach (ProfileState p in store.Profiles)
			{
				p.Root = store;
				foreach (ServiceState s in p.Services)
					s.Root = store;
			}
			return store;
		}

		internal void Save()
		{
			string path = StatePath;
			string dir = Path.GetDirectoryName(path);
			if (dir.Length > 0)
				Directory.CreateDirectory(dir);
			using (FileStream fs = File.Create(path))
				new XmlSerializer(typeof(FirewallStore)).Serialize(fs, this);
		}

		internal ProfileState Find(string type)
		{
			return Profiles.Find(p => p.Type == type);
		}
	}

	public class ProfileState : INetFwProfile
	{
		[XmlAttribute] public string Type;
		[XmlAttribute] public bool Enabled;
		[XmlAttribute] public bool NoExceptions;
		public IcmpState Icmp = new IcmpState();
		[XmlElement("Port")] public List<PortState> Ports = new List<PortState>();
		[XmlElement("Application")] public List<AppState> Applications = new List<AppState>();
		[XmlElement("Service")] public List<ServiceState> Services = new List<ServiceState>();
		internal FirewallStore Root;

		bool INetFwProfile.FirewallEnabled
		{
			get { return Enabled; }
			set { Enabled = value; Root.Save(); }
		}

		bool INetFwProfile.ExceptionsNotAllowed
		{
			get { return NoExceptions; }
			set { NoExceptions = value; Root.Save(); }
		}

		INetFwIcmpSettings INetFwProfile.IcmpSettings
		{
			get { Icmp.Root = Root; return Icmp; }
		}

		INetFwOpenPorts INetFwProfile.GloballyOpenPorts
		{
			get { return new OpenPorts(Ports, Root); }
		}

		INetFwAuthorizedApplications INetFwProfile.AuthorizedApplications
		{
			get { return new AuthorizedApplications(Applications, Root); }
		}

		INetFwServices INetFwProfile.Services
		{
			get { return new ServiceList(Services); }
		}
	}

	public class IcmpState : INetFwIcmpSettings
	{
		[XmlAttribute] public bool InboundEchoRequest, InboundMaskRequest, InboundRouterRequest, InboundTimestampRequest,
			OutboundDestinationUnreachable, OutboundPacketTooBig, OutboundParameterProblem, OutboundSourceQuench,
			OutboundTimeExceeded, Redirect;
		internal FirewallStore Root;

		bool Set(ref bool field, bool value) { field = value; Root.Save(); return value; }

		[XmlIgnore] public bool AllowInboundEchoRequest { get { return InboundEchoRequest; } set { Set(ref InboundEchoRequest, value); } }
		[XmlIgnore] public bool AllowInboundMaskRequest { get { return InboundMaskRequest; } set { Set(ref InboundMaskRequest, value); } }
		[XmlIgnore] public bool AllowInboundRouterRequest { get { return InboundRouterRequest; } set { Set(ref InboundRouterRequest, value); } }
		[XmlIgnore] public bool AllowInboundTimestampRequest { get { return InboundTimestampRequest; } set { Set(ref InboundTimestampRequest, value); } }
		[XmlIgnore] public bool AllowOutboundDestinationUnreachable { get { return OutboundDestinationUnreachable; } set { Set(ref OutboundDestinationUnreachable, value); } }
		[XmlIgnore] public bool AllowOutboundPacketTooBig { get { return OutboundPacketTooBig; } set { Set(ref OutboundPacketTooBig, value); } }
		[XmlIgnore] public bool AllowOutboundParameterProblem { get { return OutboundParameterProblem; } set { Set(ref OutboundParameterProblem, value); } }
		[XmlIgnore] public bool AllowOutboundSourceQuench { get { return OutboundSourceQuench; } set { Set(ref OutboundSourceQuench, value); } }
		[XmlIgnore] public bool AllowOutboundTimeExceeded { get { return OutboundTimeExceeded; } set { Set(ref OutboundTimeExceeded, value); } }
		[XmlIgnore] public bool AllowRedirect { get { return Redirect; } set { Set(ref Redirect, value); } }
	}

	public class PortState : NetFwOpenPort
	{
		[XmlAttribute("name")] public string PortName;
		[XmlAttribute("port")] public int Number;
		[XmlAttribute("protocol")] public NET_FW_IP_PROTOCOL_ IpProtocol;
		[XmlAttribute("scope")] public NET_FW_SCOPE_ PortScope;
		[XmlAttribute("enabled")] public bool IsEnabled;
		internal FirewallStore Root;

		[XmlIgnore] public string Name { get { return PortName; } set { PortName = value; Root.Save(); } }
		[XmlIgnore] public int Port { get { return Number; } set { Number = value; Root.Save(); } }
		[XmlIgnore] public NET_FW_IP_PROTOCOL_ Protocol { get { return IpProtocol; } set { IpProtocol = value; Root.Save(); } }
		[XmlIgnore] public NET_FW_SCOPE_ Scope { get { return PortScope; } set { PortScope = value; Root.Save(); } }
		[XmlIgnore] public bool Enabled { get { return IsEnabled; } set { IsEnabled = value; Root.Save(); } }
	}

	public class AppState : NetFwAuthorizedApplication
	{
		[XmlAttribute("name")] public string AppName;
		[XmlAttribute("image")] public string Image;
		[XmlAttribute("scope")] public NET_FW_SCOPE_ AppScope;
		[XmlAttribute("enabled")] public bool IsEnabled;
		internal FirewallStore Root;

		[XmlIgnore] public string Name { get { return AppName; } set { AppName = value; Root.Save(); } }
		[XmlIgnore] public string ProcessImageFileName { get { return Image; } set { Image = value; Root.Save(); } }
		[XmlIgnore] public NET_FW_SCOPE_ Scope { get { return AppScope; } set { AppScope = value; Root.Save(); } }
		[XmlIgnore] public bool Enabled { get { return IsEnabled; } set { IsEnabled = value; Root.Save(); } }
	}

	public class ServiceState : INetFwService
	{
		[XmlAttribute("name")] public string ServiceName;
		[XmlElement("Port")] public List<PortState> Ports = new List<PortState>();
		internal FirewallStore Root;

		[XmlIgnore] public string Name { get { return ServiceName; } }
		public INetFwOpenPorts GloballyOpenPorts { get { return new OpenPorts(Ports, Root); } }
	}

	internal class OpenPorts : INetFwOpenPorts
	{
		readonly List<PortState> m_ports;
		readonly FirewallStore m_root;

		internal OpenPorts(List<PortState> ports, FirewallStore root)
		{
			m_ports = ports;
			m_root = root;
			foreach (PortState p in ports)
				p.Root = root;
		}

		public int Count { get { return m_ports.Count; } }

		public void Add(INetFwOpenPort port)
		{
			m_ports.RemoveAll(p => p.Number == port.Port && p.IpProtocol == port.Protocol);
			// Only name, port, protocol, scope and enabled are copied. A port in the Windows
			// Firewall also keeps its IP version and remote addresses.
			m_ports.Add(new PortState { PortName = port.Name, Number = port.Port, IpProtocol = port.Protocol, PortScope = port.Scope, IsEnabled = port.Enabled, Root = m_root });
			m_root.Save();
		}

		public void Remove(int portNumber, NET_FW_IP_PROTOCOL_ ipProtocol)
		{
			if (m_ports.RemoveAll(p => p.Number == portNumber && p.IpProtocol == ipProtocol) == 0)
				throw new FileNotFoundException("No open port " + portNumber + " " + ipProtocol);
			m_root.Save();
		}

		public INetFwOpenPort Item(int portNumber, NET_FW_IP_PROTOCOL_ ipProtocol)
		{
			PortState port = m_ports.Find(p => p.Number == portNumber && p.IpProtocol == ipProtocol);
			if (port == null)
				throw new FileNotFoundException("No open port " + portNumber + " " + ipProtocol);
			return port;
		}

		public IEnumerator GetEnumerator()
		{
			return m_ports.ToArray().GetEnumerator();
		}
	}

	internal class AuthorizedApplications : INetFwAuthorizedApplications
	{
		readonly List<AppState> m_apps;
		readonly FirewallStore m_root;

		internal AuthorizedApplications(List<AppState> apps, FirewallStore root)
		{
			m_apps = apps;
			m_root = root;
			foreach (AppState a in apps)
				a.Root = root;
		}

		public int Count { get { return m_apps.Count; } }

		public void Add(INetFwAuthorizedApplication app)
		{
			m_apps.RemoveAll(a => string.Equals(a.Image, app.ProcessImageFileName, StringComparison.OrdinalIgnoreCase));
			m_apps.Add(new AppState { AppName = app.Name, Image = app.ProcessImageFileName, AppScope = app.Scope, IsEnabled = app.Enabled, Root = m_root });
			m_root.Save();
		}

		public void Remove(string imageFileName)
		{
			if (m_apps.RemoveAll(a => string.Equals(a.Image, imageFileName, StringComparison.OrdinalIgnoreCase)) == 0)
				throw new FileNotFoundException("No authorized application " + imageFileName);
			m_root.Save();
		}

		public INetFwAuthorizedApplication Item(string imageFileName)
		{
			AppState app = m_apps.Find(a => string.Equals(a.Image, imageFileName, StringComparison.OrdinalIgnoreCase));
			if (app == null)
				throw new FileNotFoundException("No authorized application " + imageFileName);
			return app;
		}

		public IEnumerator GetEnumerator()
		{
			return m_apps.ToArray().GetEnumerator();
		}
	}

	/// <summary>
	/// The list holds only the services found in the state file, so a new file gives an empty list,
	/// and it has no Item lookup. The Windows Firewall always lists its predefined services (file
	/// and printer sharing, UPnP framework, remote desktop) and finds each one by type through
	/// Item.
	/// </summary>
	internal class ServiceList : INetFwServices
	{
		readonly List<ServiceState> m_services;

		internal ServiceList(List<ServiceState> services)
		{
			m_services = services;
		}

		public int Count { get { return m_services.Count; } }

		public IEnumerator GetEnumerator()
		{
			return m_services.ToArray().GetEnumerator();
		}
	}
}
