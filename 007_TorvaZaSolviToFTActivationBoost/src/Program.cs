/*
 * Runs the program either from a console or as a Windows service. With "-console" as the first
 * argument, a BoostController is started and stopped directly, with key presses in between.
 * Otherwise the service is handed to the service control manager.
 */
using System;
using System.ServiceProcess;
using System.Diagnostics;
using System.Management;
using System.Net.Sockets;
using System.Security.Principal;
using System.IO.Pipes;
using System.Runtime.Serialization.Formatters.Binary;
using TorvaZa.SolviTo.FTActivationBoost;
using TorvaZa.SolviTo.EventViewer;
using SolviToDiagnostics;

namespace TorvaZa.SolviTo.FTActivationBoost
{
internal static class Program
{
    /// <summary>
    /// Prints each trace message to the console in console mode.
    /// </summary>
    internal class SimTracer : TraceBase
    {
        public override void Trace(string message)
        {
            Console.WriteLine(message);
        }
    }

    /// <summary>
    /// The main entry point for the application.
    /// </summary>
    static void Main(string[] args)
    {
        // Trim accepts the switch with surrounding spaces; only the first argument is checked.
        if (args.Length > 0 && "-console" == args[0].Trim())
        {
            BoostController bc = new BoostController(new SimTracer());
            Console.WriteLine("calling BoostController.OnStart");
            bc.OnStart();
            Console.WriteLine("service started; press a key to stop");
            Console.ReadKey(false);

            Console.WriteLine("calling BoostController.OnStop");
            bc.OnStop();
            Console.WriteLine("service stopped; press a key to close the console");
            Console.ReadKey(false);
            return;
        }

        ServiceBase[] ServicesToRun;
        ServicesToRun = new ServiceBase[] 
		{ 
			new FTActivationBoost(new ServiceTracer()) 
		};
        // Blocks until the service stops.
        ServiceBase.Run(ServicesToRun);
    }
}
}
