/*
 * Exports one hierarchy object through a database export component and reshapes the result for the
 * node pipeline. InitConfig must run first: it compiles the stylesheet with the configured id
 * attribute name and reads the ini file name and credentials. ProcessRaw then connects, validates
 * the input, and derives an output directory from the context's command-line arguments. It calls
 * ExportExtended, wraps the converted result, runs the stylesheet and returns the root element.
 * The connection in m_HDocObj is opened by InitDB and released by UnInitDB within each ProcessRaw
 * call.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Xsl;
using System.Xml.XPath;
using System.IO;
using MSXML2;
using Torvirio.Lanmelix.Base;
namespace Torvirio.Lanmelix
{
    public enum MessageId
    {
        /// <summary>
        /// Logged by GetSecFromConfig as the text of its numeric value, which is 0 as the first
        /// enum member.
        /// </summary>
        NoConfigSection
    }

    public class ExportNode : ProcessingNode
    {
        /// <summary>
        /// Connection object; InitDB creates or reuses it, UnInitDB releases it and sets it to
        /// null.
        /// </summary>
        private Hdoc m_HDocObj;
        private string m_sUser;
        private string m_sPass;
        private string m_sIniFileName;
        /// <summary>
        /// Compiled from StylesheetTxt in InitConfig, so ProcessRaw depends on InitConfig having
        /// run.
        /// </summary>
        private System.Xml.Xsl.XslCompiledTransform m_xslt;

        /// <summary>
        /// Copies elements and attributes unchanged, except that each HObject gets an extra first
        /// ObjectAttr child. That child's Name is the placeholder replaced in InitConfig, and its
        /// Value is generate-id(), which is unique per node within one transform. An HObject only
        /// keeps its attributes and its ObjectAttr and HObject children; other children are
        /// dropped.
        /// </summary>
        private const string StylesheetTxt = 
                        "<?xml version='1.0' encoding='UTF-8'?>" +
                        "<xsl:stylesheet version='1.0' " +
                        "xmlns:xsl='http://www.w3.org/1999/XSL/Transform' xmlns:fo='http://www.w3.org/1999/XSL/Format'>" +
                        "<xsl:template match='/'>" +
                            "<xsl:apply-templates/>" +
                        "</xsl:template>" +
                        "<xsl:template match='HObject'>" +
                        "<HObject>" +
                        "<xsl:apply-templates select='@*'/>" +
                        "<ObjectAttr>" +
                        "<xsl:attribute name='Name'>%XMLIDName%</xsl:attribute>" +
                        "<xsl:attribute name='Value'>" +
                        "<xsl:value-of select='generate-id()'/>" +
                        "</xsl:attribute>" +
                        "</ObjectAttr>" +
                        "<xsl:apply-templates select='ObjectAttr | HObject'/>" +
                        "</HObject>" +
                        "</xsl:template>" +

                        "<xsl:template match='* | @*'>" +
                        "<xsl:copy>" +
                            "<xsl:apply-templates select='@* | node()' />" +
                        "</xsl:copy>" +
                        "</xsl:template>" +
                    
                        "</xsl:stylesheet>";

        public ExportNode()
        {
            m_xslt = new System.Xml.Xsl.XslCompiledTransform();
        }

        protected override System.Xml.XmlElement ProcessRaw(System.Xml.XmlElement xmlInput)
        {
            XmlNodeReader      nodeReader;
            System.Text.StringBuilder       sbOutput;
            string              exportPath = string.Empty;
            var xmlDocOut = new XmlDocument();
            var wrapperDoc = new XmlDocument();


            InitDB();

            ValidateInputXml(xmlInput);

            // Only the first Hierarchy Name attribute and the first HObject in document order are
            // used; later ones are ignored.
            var hierarchyName = xmlInput.SelectSingleNode("//Hierarchy/@Name").InnerText;
            var contextNode = (XmlElement)xmlInput.SelectSingleNode("//HObject");

            // Without a context element, or without an Output argument, an empty export path is
            // passed on.
            if (ContextElement != null)
            {
                CommandLineArgumentsInContextReplyData args = Torvirio.Lanmelix.Base.Misc.GetCommandLineArgumentsInContext(ContextElement.OwnerDocument);

                if (args.Result.Contains("Output"))
                {
                    exportPath = (string)args.Result["Output"];

                    // Only the directory is kept. For example, "C:\out\data.xml" gives "C:\out",
                    // and a relative "exp\a.xml" with current directory "D:\work" gives
                    // "D:\work\exp".
                    if (Path.IsPathRooted(exportPath))
                    {
                        exportPath = Path.GetDirectoryName(Path.GetFullPath(exportPath));
                    }
                    else
                    {
                        exportPath = Path.GetDirectoryName(Path.GetFullPath(Path.Combine(args.CurrentDirectory, exportPath)));
                    }

                }
            }

            DOMDocument30 xmlDocumentIn =
                m_HDocObj.ExportExtended(contextNode, hierarchyName, false, exportPath, InputClassInfos());

            if (xmlDocumentIn == null) {
                throw new LanmelixException("Export from HyperDoc has failed.");
            }

            // Gets incoming Xml using MS xsl transform
            var nestedInput = 
                (XmlElement)wrapperDoc.AppendChild(wrapperDoc.CreateElement("LANMELIXNodeInput"));
            // nestedInput is reassigned to the inner element, giving
            // LANMELIXNodeInput/TorvirioDataExchangeFormat/export root.
            nestedInput = (XmlElement)nestedInput.AppendChild(wrapperDoc.CreateElement("TorvirioDataExchangeFormat"));
            // The converted root is deep-imported, because a node from another document cannot be
            // appended directly.
            nestedInput.AppendChild(wrapperDoc.ImportNode(Misc.ConvertMSXmlToNet(xmlDocumentIn).DocumentElement, true));

            

            nodeReader = new XmlNodeReader(wrapperDoc);

            var xpathDoc = new System.Xml.XPath.XPathDocument(nodeReader);

            sbOutput = new System.Text.StringBuilder();
            // The transform writes into this string, which is then reparsed into xmlDocOut.
            XmlWriter writer = System.Xml.XmlWriter.Create(sbOutput);

            m_xslt.Transform(xpathDoc, writer);

            xmlDocOut.LoadXml(sbOutput.ToString());

            // Released on every call, so the next call's InitDB opens a new connection.
            UnInitDB();

            return xmlDocOut.DocumentElement;
        }

        /// <summary>
        /// An existing connection is discarded if the ini file or user has changed since it was
        /// created; otherwise it is reused.
        /// </summary>
        private void InitDB()
        {
            if (m_HDocObj != null && (m_HDocObj.IniFileName != m_sIniFileName || m_HDocObj.UserName != m_sUser))
            {
                m_HDocObj = null;
            }

            if (m_HDocObj == null)
            {
                m_HDocObj = new Torvirio.Lanmelix.Hdoc(this);
                m_HDocObj.InitHDComponents(m_sIniFileName, m_sUser, m_sPass);
            }
        }

        private void UnInitDB()
        {
            if (m_HDocObj != null)
            {
                m_HDocObj.UninitializeHDComponents();
                m_HDocObj = null;
            }
        }
 
        public override void InitConfig(System.Xml.XmlElement xmlConfig)
        {
            base.InitConfig(xmlConfig);

            string strMessage;
            // Fills the Name of the generated ObjectAttr with the configured id attribute name.
            string StylesheetReplacedTxt = StylesheetTxt.Replace("%XMLIDName%", XmlIdName);
            m_xslt.Load(XmlReader.Create(new StringReader(StylesheetReplacedTxt)));

            // A missing HDocDB section throws ArgumentException here because the type passed is
            // ErrorMessage.
            XmlElement HDocDBSec = GetSecFromConfig(xmlConfig, ("HDocDB"), ILogWriter.MessageType.ErrorMessage);

            // GetAttribute returns an empty string for a missing attribute, so a missing and an
            // empty IniFile both fail here.
            m_sIniFileName = HDocDBSec.GetAttribute("IniFile");
            if (m_sIniFileName.Length == 0) {
               strMessage = "Incomplete DB information in config file - ini file name is empty.";
               throw new LanmelixException(strMessage);
            }

            // An empty user name is rejected below, but an empty password is accepted.
            LanmelixCredentials cred = GetPasswordForHdoc(m_sIniFileName, HDocDBSec);
            m_sUser = cred.UserName;
            m_sPass = cred.Password;


            if (m_sUser.Length == 0) {
               strMessage = "Incomplete DB information in INI file - user name is empty.";
               throw new LanmelixException(strMessage);
            }
        }

        /// <summary>
        /// For the error type a missing section throws; for any other type it is logged under
        /// MessageId.NoConfigSection and null is returned.
        /// </summary>
        XmlElement GetSecFromConfig(XmlElement xeConfig, string sSecName, ILogWriter.MessageType ErrType)
        {
            string strMessage;
            // The name is evaluated as an XPath relative to the config element, so "HDocDB"
            // matches a direct child of that name.
            var xeSection = (XmlElement)xeConfig.SelectSingleNode((sSecName));
            if (xeSection == null)
            {
                strMessage = string.Format(System.Globalization.CultureInfo.CurrentCulture,
                            "There is no section '{0}' in config file.", sSecName);
                if (ErrType == ILogWriter.MessageType.ErrorMessage)
                    throw (new System.ArgumentException(strMessage));
                else
                    Logger.Write(NodeName, ErrType, Convert.ToString((int)MessageId.NoConfigSection, System.Globalization.CultureInfo.CurrentCulture), strMessage);
            }

            // Null when the section is missing and the type is not ErrorMessage.
            return xeSection;
        }
    }
}
