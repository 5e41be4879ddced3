// Stand-in for the 5D LAC web service: the console start of the SOAP server in LacServer.cs.
// LacServer.exe [--port N] [--data file.xml]; it serves until the process is ended.
namespace LacStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            SoapStandIn.SoapServer.Run(new LacServer(), args, 8091, "/5dwebservice/lac.asmx");
        }
    }
}
