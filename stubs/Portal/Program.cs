// STAND-IN for the remote web portal (see PortalServer.cs): mono Portal.exe <port> [data folder]
using System;
using System.Threading;

namespace Portal
{
    static class Program
    {
        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8090;
            var server = new PortalServer(port, args.Length > 1 ? args[1] : "portal-data").Start();
            Console.WriteLine("Portal stand-in on http://127.0.0.1:" + port + "/ (data: " + server.DataDir + ")");
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
