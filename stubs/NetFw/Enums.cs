// Stand-in for the Windows Firewall type library's enums (values as the OS type library gives them).
namespace NetFwPublicTypeLib
{
	public enum NET_FW_PROFILE_TYPE_
	{
		NET_FW_PROFILE_DOMAIN = 0,
		NET_FW_PROFILE_STANDARD = 1,
		NET_FW_PROFILE_CURRENT = 2
	}

	public enum NET_FW_PROFILE_TYPE2_
	{
		NET_FW_PROFILE2_DOMAIN = 1,
		NET_FW_PROFILE2_PRIVATE = 2,
		NET_FW_PROFILE2_PUBLIC = 4
	}

	public enum NET_FW_IP_PROTOCOL_
	{
		NET_FW_IP_PROTOCOL_TCP = 6,
		NET_FW_IP_PROTOCOL_UDP = 17
	}

	public enum NET_FW_SCOPE_
	{
		NET_FW_SCOPE_ALL = 0,
		NET_FW_SCOPE_LOCAL_SUBNET = 1
	}
}

namespace NetFwTypeLib
{
	// The code imports this namespace too (the firewall type library under its other interop name); it uses no type from it.
	internal static class NamespaceMarker
	{
	}
}
