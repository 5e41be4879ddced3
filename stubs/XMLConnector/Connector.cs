// Stand-in for the XMLConnector Connector component of the HyperDoc host: writes the database's
// objects, documents and configuration into an MSXML document in the HDocDatabase XML format, and
// imports such XML into the database. Its behaviour comes with the database stand-in.
using System;
using DalriLio;
using HDocBase;
using MSXML2;
using TSLDBTreeDef;

namespace XMLConnector
{
    public class Connector
    {
        /// <summary>The HDocDatabase header element, made in xmlDoc (not appended).</summary>
        public IXMLDOMElement GetHDocHeader(IXMLDOMDocument2 xmlDoc)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// A Hierarchy element holding ho with lDownLevels levels below it and lUpLevels above it
        /// (-1: all), made in xmlDoc; lMask holds HObjectExportXMLMasks bits.
        /// </summary>
        public IXMLDOMElement ExportObjectsToXML(string sUserName, Base HDBase, IXMLDOMDocument2 xmlDoc, HObject ho, int lDownLevels, int lUpLevels, int lMask)
        {
            throw new NotImplementedException();
        }

        /// <summary>The element of the document sDocId of type lDocType, made in xmlDoc, or null.</summary>
        public IXMLDOMElement ExportDocsToXML(IXMLDOMDocument2 xmlDoc, string sDocId, int lDocType, HObject ho, object vExtra, Base HDBase, ref int lErCode, string sUserName, bool fWithFiles, ref int lSookCode)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The HDocCfg element of the database's configuration, made in xmlDoc: its object types
        /// (lMask bits 1, 2, 4 and 8) and its hierarchies (bit 16).
        /// </summary>
        public IXMLDOMElement ExportCfgXML(Base HDBase, IXMLDOMDocument2 xmlDoc, ObjType ot, TreeDef td, int lMask)
        {
            throw new NotImplementedException();
        }

        /// <summary>Imports the HDocDatabase element into the database.</summary>
        public void ImportFromXML(IXMLDOMElement xmlImport, Base HDBase)
        {
            throw new NotImplementedException();
        }
    }
}
