// Stand-in for the TOBIS identity registry: the console start of the SOAP server in TobisServer.cs.
// TobisServer.exe [--port N] [--data file.xml]; it serves until the process is ended.
namespace TobisStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            SoapStandIn.SoapServer.Run(new TobisServer(), args, 8089, "/tobis/TOBISWebService.asmx");
        }
    }
}
