// Stand-in for the 5D LAC web service: the console start of the SOAP server in LacServer.cs.
// LacServer.exe [--port N] [--data file.xml]; it serves until the process is ended.
using System;
using System.Threading;

namespace LacStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int iPort = 8091;
            string sDataFile = null;
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") iPort = int.Parse(args[++i]);
                else if (args[i] == "--data") sDataFile = args[++i];
            }
            LacServer server = new LacServer();
            server.Start(iPort, sDataFile);
            Console.WriteLine("5D LAC stand-in listening on http://127.0.0.1:{0}/5dwebservice/lac.asmx", server.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
