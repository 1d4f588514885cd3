// The framework's ServiceBase, under its own name beside the ServiceController stand-in: a service class
// derives from this one, which is the framework's (so Mono's service host, mono-service, runs it).
extern alias framework;

namespace System.ServiceProcess
{
    public class ServiceBase : framework::System.ServiceProcess.ServiceBase
    {
        public static void Run(ServiceBase[] services)
        {
            framework::System.ServiceProcess.ServiceBase.Run(services);
        }
    }
}
