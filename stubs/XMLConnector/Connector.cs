// Stand-in for the XMLConnector Connector component of the HyperDoc host: writes the objects,
// documents and configuration of the database stand-in (HyperDoc.Database, reached through the
// session's DBA) into an MSXML document in the HDocDatabase XML format, and imports such XML into
// the database (XmlImport.cs).
using System;
using System.Xml;
using DalriLio;
using HDocBase;
using HyperDoc;
using MSXML2;
using TSLDBTreeDef;

namespace XMLConnector
{
    public class Connector
    {
        /// <summary>The HDocDatabase header element, made in xmlDoc (not appended).</summary>
        public IXMLDOMElement GetHDocHeader(IXMLDOMDocument2 xmlDoc)
        {
            IXMLDOMElement xeHeader = xmlDoc.createElement("HDocDatabase");
            xeHeader.setAttribute("version", "1.0");
            return xeHeader;
        }

        /// <summary>
        /// A Hierarchy element, made in xmlDoc, holding ho with lDownLevels levels below it and
        /// lUpLevels levels of its ancestors above it (-1: all, up to the root), each ancestor with
        /// only the branch that leads to ho. lMask holds HObjectExportXMLMasks bits; of them
        /// hobjxmlExportNulls counts here.
        /// </summary>
        public IXMLDOMElement ExportObjectsToXML(string sUserName, Base HDBase, IXMLDOMDocument2 xmlDoc, HObject ho, int lDownLevels, int lUpLevels, int lMask)
        {
            XmlDocument xd = new XmlDocument();
            bool fExportNulls = (lMask & (int)HObjectExportXMLMasks.hobjxmlExportNulls) != 0;
            TreeNode node = ((HObjectStandIn)ho).Node;
            XmlElement xeBranch = node.Export(xd, lDownLevels, fExportNulls);
            TreeNode parent;
            for (int i = 0; (lUpLevels < 0 || i < lUpLevels) && (parent = node.GetParent()) != null; i++)
            {
                node = parent;
                XmlElement xeAncestor = node.Export(xd, 0, fExportNulls);
                xeAncestor.AppendChild(xeBranch);
                xeBranch = xeAncestor;
            }
            XmlElement xeHierarchy = xd.CreateElement("Hierarchy");
            xeHierarchy.SetAttribute("Name", node.Tree.GetName());
            xeHierarchy.AppendChild(xeBranch);
            return XmlBridge.MakeIn(xmlDoc, xeHierarchy);
        }

        /// <summary>
        /// A LogDocs element, made in xmlDoc, holding the logical document sDocId (of type
        /// lDocType, unless that is 0) as the database holds it, with its physical documents and
        /// spots; null, with lErCode 1, when the database holds no such document.
        /// </summary>
        public IXMLDOMElement ExportDocsToXML(IXMLDOMDocument2 xmlDoc, string sDocId, int lDocType, HObject ho, object vExtra, Base HDBase, ref int lErCode, string sUserName, bool fWithFiles, ref int lSookCode)
        {
            XmlElement xeLogDoc = GetDatabase(HDBase).FindDocument(sDocId);
            if (xeLogDoc == null || (lDocType != 0 && xeLogDoc.GetAttribute("DocType") != lDocType.ToString()))
            {
                lErCode = 1;
                return null;
            }
            lErCode = 0;
            IXMLDOMElement xeLogDocs = xmlDoc.createElement("LogDocs");
            XmlBridge.AppendTo(xeLogDocs, xeLogDoc);
            return xeLogDocs;
        }

        /// <summary>
        /// The HDocCfg element of the database's configuration, made in xmlDoc: its object types
        /// (lMask bits 1, 2, 4 and 8: names, primary keys, form fields, attributes) and its
        /// hierarchies (bit 16), all of them (Hdoc hands in an empty ObjType and TreeDef).
        /// </summary>
        public IXMLDOMElement ExportCfgXML(Base HDBase, IXMLDOMDocument2 xmlDoc, ObjType ot, TreeDef td, int lMask)
        {
            return XmlBridge.MakeIn(xmlDoc, GetDatabase(HDBase).TreeDef.ExportCfg(new XmlDocument(), lMask));
        }

        /// <summary>
        /// Imports the HDocDatabase element into the database (see XmlImport) and writes the
        /// database back into its data file; a part that can't be imported throws before the
        /// file is written. Documents attached are copied into the database when the session's
        /// document manager is set to (SetCopyDocsOnAttach).
        /// </summary>
        public void ImportFromXML(IXMLDOMElement xmlImport, Base HDBase)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(xmlImport.xml);
            if (xd.DocumentElement.Name != "HDocDatabase")
                throw new ArgumentException("The import is no HDocDatabase element.", "xmlImport");
            Database db = GetDatabase(HDBase);
            new XmlImport(db, HDBase.GetDocMan()).Run(xd.DocumentElement);
            db.Save();
        }

        private static Database GetDatabase(Base HDBase)
        {
            return ((TSLDBA.DBA)HDBase.GetDBA()).Database;
        }
    }
}
