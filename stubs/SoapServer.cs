// Shared part of the SOAP stand-ins in stubs/ (TobisServer for the TOBIS identity registry,
// LacServer for the 5D LAC web service): an HTTP listener on 127.0.0.1 that hands each SOAP 1.1
// call (document/literal, wrapped) to the server, keeps the server's data in the XML file it is
// started with, and writes the reply envelope or a SOAP fault.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;

namespace SoapStandIn
{
    public abstract class SoapServer
    {
        protected const string NamespaceSoap = "http://schemas.xmlsoap.org/soap/envelope/";

        private HttpListener m_Listener;
        private Thread m_Thread;
        private string m_DataFile;
        protected XmlDocument m_Data;

        public int Port { get; private set; }

        /// <summary>The data the server starts with when it has no data file.</summary>
        protected abstract string EmptyData { get; }

        /// <summary>What the server stands in for, for its messages.</summary>
        protected abstract string Title { get; }

        /// <summary>Answers one call into the reply's Body; false when the operation is not served.</summary>
        protected abstract bool Respond(XmlElement call, XmlElement body);

        /// <summary>Loads the data file (when given and present) and serves on 127.0.0.1:port; port 0 takes a free one.</summary>
        public void Start(int port, string dataFile)
        {
            m_DataFile = dataFile;
            m_Data = new XmlDocument();
            if (dataFile != null && File.Exists(dataFile))
                m_Data.Load(dataFile);
            else
                m_Data.LoadXml(EmptyData);
            if (port == 0)
            {
                TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
            }
            Port = port;
            m_Listener = new HttpListener();
            m_Listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            m_Listener.Start();
            m_Thread = new Thread(Serve) { IsBackground = true };
            m_Thread.Start();
        }

        public void Stop()
        {
            m_Listener.Close();
            m_Thread.Join(5000);
        }

        /// <summary>Writes the data back to the data file it was started with, if any.</summary>
        protected void Save()
        {
            if (m_DataFile != null)
                m_Data.Save(m_DataFile);
        }

        /// <summary>The call's parameter element of that name, in any namespace; null when the call has none.</summary>
        protected static XmlNode Param(XmlElement xeCall, string sName)
        {
            return xeCall.SelectSingleNode("*[local-name()='" + sName + "']");
        }

        /// <summary>Appends the wrapped reply to the Body, element opResponse holding opResult in the namespace; returns opResult.</summary>
        protected static XmlElement AppendResult(XmlElement xeCall, XmlElement xeBody, string sNamespace)
        {
            XmlDocument xdResp = xeBody.OwnerDocument;
            return (XmlElement)xeBody.AppendChild(xdResp.CreateElement(xeCall.LocalName + "Response", sNamespace))
                .AppendChild(xdResp.CreateElement(xeCall.LocalName + "Result", sNamespace));
        }

        /// <summary>The console start: [--port N] [--data file.xml]; serves until the process is ended.</summary>
        public static void Run(SoapServer server, string[] args, int defaultPort, string path)
        {
            int iPort = defaultPort;
            string sDataFile = null;
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") iPort = int.Parse(args[++i]);
                else if (args[i] == "--data") sDataFile = args[++i];
            }
            server.Start(iPort, sDataFile);
            Console.WriteLine("{0} stand-in listening on http://127.0.0.1:{1}{2}", server.Title, server.Port, path);
            Thread.Sleep(Timeout.Infinite);
        }

        private void Serve()
        {
            while (true)
            {
                HttpListenerContext ctx;
                try { ctx = m_Listener.GetContext(); }
                catch (Exception) { return; }   // Stop closed the listener
                try { Answer(ctx); }
                catch (Exception ex) { Console.Error.WriteLine(ex); }
                finally { ctx.Response.Close(); }
            }
        }

        private void Answer(HttpListenerContext ctx)
        {
            XmlDocument xdReq = new XmlDocument();
            xdReq.Load(ctx.Request.InputStream);
            XmlElement xeCall = xdReq.SelectSingleNode("/*[local-name()='Envelope']/*[local-name()='Body']/*") as XmlElement;

            XmlDocument xdResp = new XmlDocument();
            XmlElement xeBody = (XmlElement)xdResp.AppendChild(xdResp.CreateElement("soap", "Envelope", NamespaceSoap))
                .AppendChild(xdResp.CreateElement("soap", "Body", NamespaceSoap));
            bool fServed = false;
            if (xeCall != null)
                lock (m_Data)
                    fServed = Respond(xeCall, xeBody);
            if (!fServed)
            {
                ctx.Response.StatusCode = 500;
                XmlElement xeFault = (XmlElement)xeBody.AppendChild(xdResp.CreateElement("soap", "Fault", NamespaceSoap));
                xeFault.AppendChild(xdResp.CreateElement("faultcode")).InnerText = "soap:Client";
                xeFault.AppendChild(xdResp.CreateElement("faultstring")).InnerText =
                    "The " + Title + " stand-in does not serve '" + (xeCall == null ? "" : xeCall.LocalName) + "'.";
                xeFault.AppendChild(xdResp.CreateElement("detail"));
            }
            byte[] abBody = new UTF8Encoding(false).GetBytes(xdResp.OuterXml);
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = abBody.Length;
            ctx.Response.OutputStream.Write(abBody, 0, abBody.Length);
        }
    }
}
