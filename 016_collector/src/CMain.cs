/*
 * The first command-line argument picks how the collector runs. One value runs the service
 * interactively, a second runs it interactively with trace output and swallows its exceptions, and
 * any other value hands it to the service control manager. HostEndpoint pairs an address with a
 * port and prints them as address:port.
 */
using System;
using System.ServiceProcess;
using System.Diagnostics;

public sealed class HostEndpoint
{
    public System.Net.IPAddress Address;
    public UInt32 Port;
    public HostEndpoint(UInt32 port, System.Net.IPAddress ip)
    {
        Port = port;
        Address = ip;
    }

    public override string ToString()
    {
        return Address.ToString() + ":" + Port.ToString();
    }
}

static class ServiceLauncher
{
    /// <summary>
    /// The value read from the resources is only a starting value; with no arguments none of the
    /// branches runs, and Main returns without creating a service.
    /// </summary>
    static void Main(string[] args)
    {
        string runType = MessageResources.GetMessageText06();
        if (args.Length > 0)
        {
            runType = args[0];
            if (runType == MessageResources.GetMessageText05())
            {
                CollectorService svc = new CollectorService(runType);
                svc.RunInteractive();

                Int32 iExit;
                iExit = 1;
                while (iExit > 0)
                {
                    System.Threading.Thread.Sleep(10);
                }
                svc.Stop();
                return;
            }
            if (runType == MessageResources.GetMessageText07())
            {
                Trace.WriteLine("Running debug");
                Console.WriteLine("Running debug");
                // Any exception from construction or the interactive run is swallowed, so the exit
                // trace line after the block is still written.
                try
                {
                    CollectorService svc = new CollectorService(runType);
                    svc.RunInteractive();

                    Int32 iExit;
                    iExit = 10000;
                    while (iExit > 0)
                    {
                        System.Threading.Thread.Sleep(10);
                    }
                    svc.Stop();
                }
                catch
                { }
                Trace.WriteLine("Exiting debug");
                return;
            }
            else // service
            {
                ServiceBase[] ServicesToRun;
                ServicesToRun = new ServiceBase[] { new CollectorService(runType) };
                ServiceBase.Run(ServicesToRun);
            }
        }
    }




}
