// Stand-in for the TOBIS identity registry: the console start of the SOAP server in TobisServer.cs.
// TobisServer.exe [--port N] [--data file.xml]; it serves until the process is ended.
using System;
using System.Threading;

namespace TobisStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int iPort = 8089;
            string sDataFile = null;
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") iPort = int.Parse(args[++i]);
                else if (args[i] == "--data") sDataFile = args[++i];
            }
            TobisServer server = new TobisServer();
            server.Start(iPort, sDataFile);
            Console.WriteLine("TOBIS stand-in listening on http://127.0.0.1:{0}/tobis/TOBISWebService.asmx", server.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
