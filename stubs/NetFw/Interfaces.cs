// Stand-in for the Windows Firewall type library's interfaces: the members the firewall utility calls.
using System.Collections;

namespace NetFwPublicTypeLib
{
	public interface INetFwMgr
	{
		INetFwPolicy LocalPolicy { get; }
		NET_FW_PROFILE_TYPE_ CurrentProfileType { get; }
	}

	public interface INetFwPolicy
	{
		INetFwProfile CurrentProfile { get; }
		INetFwProfile GetProfileByType(NET_FW_PROFILE_TYPE_ profileType);
	}

	public interface INetFwPolicy2
	{
		int CurrentProfileTypes { get; }
		void set_FirewallEnabled(NET_FW_PROFILE_TYPE2_ profileType, bool enabled);
	}

	/// <summary>
	/// The real profile interface also has members such as Type, NotificationsDisabled and
	/// RemoteAdminSettings; only the members the utility calls are declared here.
	/// </summary>
	public interface INetFwProfile
	{
		bool FirewallEnabled { get; set; }
		bool ExceptionsNotAllowed { get; set; }
		INetFwIcmpSettings IcmpSettings { get; }
		INetFwOpenPorts GloballyOpenPorts { get; }
		INetFwAuthorizedApplications AuthorizedApplications { get; }
		INetFwServices Services { get; }
	}

	public interface INetFwIcmpSettings
	{
		bool AllowInboundEchoRequest { get; set; }
		bool AllowInboundMaskRequest { get; set; }
		bool AllowInboundRouterRequest { get; set; }
		bool AllowInboundTimestampRequest { get; set; }
		bool AllowOutboundDestinationUnreachable { get; set; }
		bool AllowOutboundPacketTooBig { get; set; }
		bool AllowOutboundParameterProblem { get; set; }
		bool AllowOutboundSourceQuench { get; set; }
		bool AllowOutboundTimeExceeded { get; set; }
		bool AllowRedirect { get; set; }
	}

	public interface INetFwOpenPort
	{
		string Name { get; set; }
		int Port { get; set; }
		NET_FW_IP_PROTOCOL_ Protocol { get; set; }
		NET_FW_SCOPE_ Scope { get; set; }
		bool Enabled { get; set; }
	}

	public interface NetFwOpenPort : INetFwOpenPort
	{
	}

	public interface INetFwOpenPorts : IEnumerable
	{
		int Count { get; }
		void Add(INetFwOpenPort port);
		void Remove(int portNumber, NET_FW_IP_PROTOCOL_ ipProtocol);
		INetFwOpenPort Item(int portNumber, NET_FW_IP_PROTOCOL_ ipProtocol);
	}

	public interface INetFwAuthorizedApplication
	{
		string Name { get; set; }
		string ProcessImageFileName { get; set; }
		NET_FW_SCOPE_ Scope { get; set; }
		bool Enabled { get; set; }
	}

	public interface NetFwAuthorizedApplication : INetFwAuthorizedApplication
	{
	}

	public interface INetFwAuthorizedApplications : IEnumerable
	{
		int Count { get; }
		void Add(INetFwAuthorizedApplication app);
		void Remove(string imageFileName);
		INetFwAuthorizedApplication Item(string imageFileName);
	}

	public interface INetFwService
	{
		string Name { get; }
		INetFwOpenPorts GloballyOpenPorts { get; }
	}

	public interface INetFwServices : IEnumerable
	{
		int Count { get; }
	}
}
