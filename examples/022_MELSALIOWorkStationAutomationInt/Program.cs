// Example caller of the WorkStation automation client (022): mono Example.exe <licence key> [building server address]
using System;
using MELSALIO.WorkStation.Automation.Interface;

internal static class Program
{
    private static int Main(string[] args)
    {
        // With no arguments, an empty licence key is passed.
        using (var client = new AutomationClient(args.Length > 0 ? args[0] : string.Empty))
        {
            client.Logger += (sender, e) => Console.WriteLine((e.Failed ? "FAILED " : "log    ") + e.Message);

            // The building server address is the second argument, or null when it is absent.
            var open = client.Open(HostingType.InProcOwnAppDomain, args.Length > 1 ? args[1] : null);
            Console.WriteLine("Open: " + open);

            var session = client.QueryInterface<MELSALIO.WorkStation.Automation.Interface.V0.ISession>();
            Console.WriteLine("QueryInterface<ISession>: " + session);

            Console.WriteLine("Close: " + client.Close());
            // The exit code depends only on the Open result. The QueryInterface result is printed
            // but not checked.
            return open.Failed ? 1 : 0;
        }
    }
}
