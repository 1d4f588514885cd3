// Stand-in for the WMI classes the firewall utility calls (System.Management, which Mono does not implement):
// "select <properties> from Win32_Processor" on the local machine gives one processor object whose AddressWidth is
// this operating system's (64 or 32). Any other class is refused like an invalid WMI class.
using System.Collections;
using System.Text.RegularExpressions;

namespace System.Management
{
	public class ConnectionOptions
	{
	}

	public class ManagementScope
	{
		internal readonly string Path;

		public ManagementScope(string path, ConnectionOptions options)
		{
			Path = path;
		}
	}

	public class ObjectQuery
	{
		internal readonly string QueryString;

		public ObjectQuery(string query)
		{
			QueryString = query;
		}
	}

	public class ManagementException : SystemException
	{
		public ManagementException(string message) : base(message)
		{
		}
	}

	public class ManagementObject
	{
		readonly Hashtable m_props = new Hashtable(StringComparer.OrdinalIgnoreCase);

		internal ManagementObject(Hashtable props)
		{
			m_props = props;
		}

		public object this[string propertyName]
		{
			get
			{
				if (!m_props.ContainsKey(propertyName))
					throw new ManagementException("Not found: " + propertyName);
				return m_props[propertyName];
			}
		}
	}

	public class ManagementObjectCollection : IEnumerable
	{
		readonly ArrayList m_objects;

		internal ManagementObjectCollection(ArrayList objects)
		{
			m_objects = objects;
		}

		public int Count { get { return m_objects.Count; } }

		public IEnumerator GetEnumerator()
		{
			return m_objects.GetEnumerator();
		}
	}

	public class ManagementObjectSearcher
	{
		readonly ManagementScope m_scope;
		readonly ObjectQuery m_query;

		public ManagementObjectSearcher(ManagementScope scope, ObjectQuery query)
		{
			m_scope = scope;
			m_query = query;
		}

		public ManagementObjectCollection Get()
		{
			Match m = Regex.Match(m_query.QueryString, @"^\s*select\s+(.+?)\s+from\s+(\w+)\s*$", RegexOptions.IgnoreCase);
			if (!m.Success)
				throw new ManagementException("Invalid query");
			string host = m_scope.Path.TrimStart('\\').Split('\\')[0];
			// A host other than ".", localhost or this machine's name is refused here, where real
			// WMI would try to connect to it.
			if (host != "." && !string.Equals(host, "localhost", StringComparison.OrdinalIgnoreCase) &&
				!string.Equals(host, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
				throw new ManagementException("The RPC server is unavailable: " + host);
			if (!string.Equals(m.Groups[2].Value, "Win32_Processor", StringComparison.OrdinalIgnoreCase))
				throw new ManagementException("Invalid class");

			// Only these two properties exist here. The real Win32_Processor has many more, so any
			// other selected name gives an invalid-query error.
			Hashtable all = new Hashtable(StringComparer.OrdinalIgnoreCase);
			all["AddressWidth"] = (ushort)(Environment.Is64BitOperatingSystem ? 64 : 32);
			all["NumberOfLogicalProcessors"] = (uint)Environment.ProcessorCount;
			Hashtable props = new Hashtable(StringComparer.OrdinalIgnoreCase);
			foreach (string name in m.Groups[1].Value.Split(','))
			{
				string p = name.Trim();
				if (p == "*")
					props = all;
				else if (all.ContainsKey(p))
					props[p] = all[p];
				else
					throw new ManagementException("Invalid query: " + p);
			}
			return new ManagementObjectCollection(new ArrayList { new ManagementObject(props) });
		}
	}
}
