// Stand-in for the diagnostics log service: DiagnosticsLogService.exe <records file> [<address> [<port>]]
// serves LogReadService at http://<address>:<port>/SolviToLogReader (defaults 127.0.0.1 and 8082) until it is stopped.
using System;
using System.Collections;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Serialization.Formatters;

namespace WelraRix.SolviTo.Diagnostics.Service
{
	static class Program
	{
		static int Main(string[] args)
		{
			if (args.Length < 1)
			{
				Console.Error.WriteLine("usage: DiagnosticsLogService.exe <records file> [<address> [<port>]]");
				return 2;
			}
			LogReadService.RecordsFile = System.IO.Path.GetFullPath(args[0]);
			string address = args.Length > 1 ? args[1] : "127.0.0.1";
			int port = args.Length > 2 ? int.Parse(args[2]) : 8082;

			IDictionary props = new Hashtable();
			props["name"] = "SolviToLogReader";
			props["port"] = port;
			props["bindTo"] = address;
			props["machineName"] = address;
			BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
			provider.TypeFilterLevel = TypeFilterLevel.Full;
			ChannelServices.RegisterChannel(new HttpServerChannel(props, provider), false);
			RemotingConfiguration.RegisterWellKnownServiceType(typeof(LogReadService), "SolviToLogReader", WellKnownObjectMode.Singleton);

			Console.WriteLine("listening on http://{0}:{1}/SolviToLogReader", address, port);
			System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
			return 0;
		}
	}
}
