// Part of the stand-in for the XMLConnector Connector component of the HyperDoc host: the import
// of an HDocDatabase element into the database stand-in (HyperDoc.Database), which
// Connector.ImportFromXML runs. Every object, document and link is imported by its Status: add
// and upd write it, del removes it, unc (or none) leaves it as it is.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using HyperDoc;
using TSLDBTreeDef;
using TSLDocMan;

namespace XMLConnector
{
    /// <summary>
    /// Imports, in this order: the objects under ObjectTypes/ObjectType (with all their values;
    /// MatchingNode moves an object to another parent so), the HObjects of each hierarchy, the
    /// logical documents, and the links.
    /// </summary>
    internal class XmlImport
    {
        private const string SvgNs = "http://www.w3.org/2000/svg";
        private const string VdbNs = "http://torvirio.example/DTD/vdb10.dtd";

        private readonly Database m_Db;
        private readonly DocumentDatabase m_DocMan;
        // The documents written, each with whether its spots were replaced in full.
        private readonly Dictionary<string, bool> m_WrittenDocs = new Dictionary<string, bool>();

        public XmlImport(Database db, DocumentDatabase docMan)
        {
            m_Db = db;
            m_DocMan = docMan;
        }

        public void Run(XmlElement xeHDB)
        {
            // The moves to another parent that MatchingNode asks for: objects with all their values.
            foreach (XmlElement xe in xeHDB.SelectNodes("ObjectTypes/ObjectType/DBObject"))
                ImportObject(xe, GetObjType(xe.HasAttribute("Type") ? xe.GetAttribute("Type") : ((XmlElement)xe.ParentNode).GetAttribute("Name")), null, null);
            foreach (XmlElement xeTree in xeHDB.SelectNodes("Hierarchies/Hierarchy"))
            {
                TreeDef td = m_Db.TreeDef.GetTreeDef(xeTree.GetAttribute("Name"));
                if (td == null)
                    throw new InvalidDataException("The database has no hierarchy '" + xeTree.GetAttribute("Name") + "'.");
                foreach (XmlElement xe in xeTree.SelectNodes("HObject"))
                    ImportHObject(td, xe, null, null);
            }
            foreach (XmlElement xe in xeHDB.SelectNodes("LogDocs/LogDoc"))
                ImportDoc(xe);
            ImportLinks(xeHDB);
        }

        /// <summary>
        /// Imports the HObject below the HObject xeParent of class ocParent (both null at the
        /// top), then the HObjects below it; those below a removed object go with it.
        /// </summary>
        private void ImportHObject(TreeDef td, XmlElement xe, ObjCls ocParent, XmlElement xeParent)
        {
            string sClass = xe.GetAttribute("Class");
            ObjCls oc = td.GetAllClasses().Item(sClass);
            if (string.Equals(sClass, "Root", StringComparison.OrdinalIgnoreCase) || oc == td.GetRootClass())
            {
                foreach (XmlElement xeChild in xe.SelectNodes("HObject"))
                    ImportHObject(td, xeChild, td.GetRootClass(), null);
                return;
            }
            if (oc == null)
                throw new InvalidDataException("The hierarchy '" + td.GetName() + "' has no class '" + sClass + "'.");
            if (ocParent != null && !string.Equals(oc.GetParentName(), ocParent.GetName(), StringComparison.OrdinalIgnoreCase))
                throw new InvalidDataException("In the hierarchy '" + td.GetName() + "' the class '" + sClass + "' does not lie below '" + ocParent.GetName() + "'.");
            // A new or changed object lies below its parent: its foreign key holds the parent's primary key.
            List<string> parentKey = xeParent == null ? null : GetKeyValues(xeParent, ocParent.GetObjType(), true);
            if (ImportObject(xe, oc.GetObjType(), oc.GetForeignKeyDef(), parentKey))
                foreach (XmlElement xeChild in xe.SelectNodes("HObject"))
                    ImportHObject(td, xeChild, oc, xe);
        }

        /// <summary>
        /// Imports one object by its Status, found by the primary key it holds: add and upd set
        /// the values it holds of the type's fields (a new object when the key is new) and put
        /// parentKey into fk; del removes it. False when it was removed.
        /// </summary>
        private bool ImportObject(XmlElement xe, ObjType ot, KeyDef fk, List<string> parentKey)
        {
            string sStatus = xe.GetAttribute("Status");
            if (sStatus == "del")
            {
                DataObject oOld = m_Db.FindObject(ot, ot.GetKeyDef(), GetKeyValues(xe, ot, true));
                if (oOld != null)
                    DeleteObject(oOld);
                return false;
            }
            if (sStatus != "add" && sStatus != "upd")
                return true;
            DataObject o = m_Db.FindObject(ot, ot.GetKeyDef(), GetKeyValues(xe, ot, true)) ?? m_Db.AddObject(ot);
            List<string> fields = ot.GetFieldNames();
            foreach (XmlElement xeAttr in xe.SelectNodes("ObjectAttr"))
            {
                string sField = fields.Find(s => string.Equals(s, xeAttr.GetAttribute("Name"), StringComparison.OrdinalIgnoreCase));
                if (sField != null)
                    o.SetValue(sField, xeAttr.GetAttribute("Value"));
            }
            for (int i = 1; parentKey != null && i <= fk.Count && i <= parentKey.Count; i++)
                o.SetValue(fk.Item(i).GetName(), parentKey[i - 1]);
            return true;
        }

        /// <summary>Removes the object, the objects below it in every hierarchy, and their links.</summary>
        private void DeleteObject(DataObject o)
        {
            if (o.Element.ParentNode == null)
                return;
            foreach (TreeDef td in m_Db.TreeDef.GetTreeDefs())
            {
                TreeNode node = TreeNode.Find(td, o);
                if (node != null)
                    foreach (TreeNode child in node.GetChildren())
                        DeleteObject(child.Object);
            }
            foreach (XmlElement xeLink in m_Db.Document.SelectNodes("/HDocData/Links/*/Link"))
                if (Refers((XmlElement)xeLink.SelectSingleNode("DBObject"), o))
                    xeLink.ParentNode.RemoveChild(xeLink);
            o.Element.ParentNode.RemoveChild(o.Element);
        }

        /// <summary>
        /// Imports one logical document by its Status: add and upd write its attributes, DocAttr
        /// and PhysDoc (each found by its Name); del removes it with its links.
        /// </summary>
        private void ImportDoc(XmlElement xeIn)
        {
            string sId = xeIn.GetAttribute("ID");
            string sStatus = xeIn.GetAttribute("Status");
            XmlElement xeDoc = m_Db.FindDocument(sId);
            if (sStatus == "del")
            {
                if (xeDoc != null)
                    xeDoc.ParentNode.RemoveChild(xeDoc);
                foreach (XmlElement xeLink in GetLinks(sId, true))
                    xeLink.ParentNode.RemoveChild(xeLink);
                return;
            }
            if (sStatus != "add" && sStatus != "upd")
                return;
            if (xeDoc == null)
                xeDoc = (XmlElement)m_Db.GetSection("LogDocs").AppendChild(m_Db.Document.CreateElement("LogDoc"));
            foreach (XmlAttribute xa in xeIn.Attributes)
                if (xa.Name != "Status" && !xa.Name.StartsWith("xmlns"))
                    xeDoc.SetAttribute(xa.Name, xa.Value);
            foreach (XmlElement xeAttr in xeIn.SelectNodes("DocAttr"))
                GetNamedChild(xeDoc, "DocAttr", xeAttr.GetAttribute("Name")).SetAttribute("Value", xeAttr.GetAttribute("Value"));
            bool fSpotsReplaced = false;
            foreach (XmlElement xePhysIn in xeIn.SelectNodes("PhysDoc"))
            {
                string sFrom = xePhysIn.GetAttribute("AttachFrom");
                string sName = xePhysIn.GetAttribute("Name");
                if (sName.Length == 0)
                    sName = Path.GetFileName(sFrom.Replace('\\', '/'));
                XmlElement xePhys = GetNamedChild(xeDoc, "PhysDoc", sName);
                if (sFrom.Length > 0)
                    xePhys.SetAttribute("File", Attach(sId, sName, sFrom));
                XmlElement xeSpots = xePhysIn["Spots"];
                if (xeSpots != null && xeSpots.GetAttribute("Status") != "unc")
                    fSpotsReplaced |= ImportSpots(xePhys, xeSpots);
                XmlElement xeRedl = xePhysIn["Redlining"];
                if (xeRedl != null && xeRedl.GetAttribute("Status") != "unc")
                    ImportRedlining(xePhys, xeRedl);
            }
            m_WrittenDocs[sId] = fSpotsReplaced;
        }

        /// <summary>
        /// The name the attached file is kept under: with the document manager's
        /// CopyDocsOnAttach, the copy in the Documents folder beside the data file, relative to
        /// it; else the file where it is.
        /// </summary>
        private string Attach(string sId, string sName, string sFrom)
        {
            if (!File.Exists(sFrom))
                throw new FileNotFoundException("The document '" + sId + "' attaches a file that is not there.", sFrom);
            if (m_DocMan == null || !m_DocMan.CopyDocsOnAttach)
                return Path.GetFullPath(sFrom);
            string sFile = "Documents/" + string.Join("_", sId.Split(Path.GetInvalidFileNameChars())) + "/" + sName;
            string sTo = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(m_Db.FileName)), sFile);
            Directory.CreateDirectory(Path.GetDirectoryName(sTo));
            if (Path.GetFullPath(sFrom) != sTo)
                File.Copy(sFrom, sTo, true);
            return sFile;
        }

        /// <summary>
        /// Writes the spots into the PhysDoc: in full (true), or with Sel="1" only the layers
        /// (svg:g title) that the layer elements (svg:g vdb:class="layer") select by their
        /// status (del removes the layer, unc leaves it), or with none of them every layer the
        /// import holds.
        /// </summary>
        private bool ImportSpots(XmlElement xePhys, XmlElement xeIn)
        {
            XmlElement xeDb = xePhys["Spots"];
            XmlElement xeNew = CopyVectors(xeIn);
            if (xeIn.GetAttribute("Sel") != "1")
            {
                if (xeDb == null)
                    xePhys.PrependChild(xeNew);
                else
                    xePhys.ReplaceChild(xeNew, xeDb);
                return true;
            }
            if (xeDb == null)
                xeDb = (XmlElement)xePhys.PrependChild(xePhys.OwnerDocument.CreateElement("Spots"));
            xeDb.SetAttribute("Units", xeIn.GetAttribute("Units"));
            XmlElement svgDb = Children(xeDb, SvgNs, "svg").Find(x => true)
                ?? (XmlElement)xeDb.AppendChild(xeDb.OwnerDocument.CreateElement("svg", "svg", SvgNs));
            XmlElement svgIn = Children(xeIn, SvgNs, "svg").Find(x => true);
            XmlElement svgNew = Children(xeNew, SvgNs, "svg").Find(x => true);
            if (svgIn == null)
                return false;
            Dictionary<string, string> layers = new Dictionary<string, string>();
            foreach (XmlElement xeLayer in Children(svgIn, SvgNs, "g"))
                if (xeLayer.GetAttribute("class", VdbNs) == "layer")
                    layers[xeLayer.GetAttribute("title")] = xeLayer.GetAttribute("status");
            if (layers.Count == 0)
                foreach (XmlElement xeLayer in Children(svgNew, SvgNs, "g"))
                    layers[xeLayer.GetAttribute("title")] = "upd";
            foreach (KeyValuePair<string, string> layer in layers)
            {
                if (layer.Value == "unc")
                    continue;
                XmlElement xeOld = Children(svgDb, SvgNs, "g").Find(x => x.GetAttribute("title") == layer.Key);
                XmlElement xeLayerNew = layer.Value == "del" ? null : Children(svgNew, SvgNs, "g").Find(x => x.GetAttribute("title") == layer.Key);
                if (xeOld != null && xeLayerNew != null)
                    svgDb.ReplaceChild(xeLayerNew, xeOld);
                else if (xeOld != null)
                    svgDb.RemoveChild(xeOld);
                else if (xeLayerNew != null)
                    svgDb.AppendChild(xeLayerNew);
            }
            return false;
        }

        /// <summary>
        /// Writes the redlining into the PhysDoc: in full, or with Sel="0" added to the
        /// database's, whose elements stay unless the import holds one of the same id.
        /// </summary>
        private void ImportRedlining(XmlElement xePhys, XmlElement xeIn)
        {
            XmlElement xeDb = xePhys["Redlining"];
            XmlElement xeNew = CopyVectors(xeIn);
            if (xeDb == null)
                xePhys.AppendChild(xeNew);
            else if (xeIn.GetAttribute("Sel") != "0")
                xePhys.ReplaceChild(xeNew, xeDb);
            else
                Merge(xeDb, xeNew);
        }

        /// <summary>
        /// Adds the elements below xeNew to those below xeDb: one with an id replaces the
        /// database's of that id; a group with a title, or an element with neither, joins the
        /// database's of that title (or name) and merges into it; the rest is added.
        /// </summary>
        private static void Merge(XmlElement xeDb, XmlElement xeNew)
        {
            foreach (XmlElement xe in Children(xeNew, null, null))
            {
                string sKey = xe.HasAttribute("id") ? "id" : xe.HasAttribute("title") ? "title" : null;
                XmlElement xeOld = Children(xeDb, xe.NamespaceURI, xe.LocalName).Find(x =>
                    sKey == null ? !x.HasAttribute("id") && !x.HasAttribute("title") : x.GetAttribute(sKey) == xe.GetAttribute(sKey));
                if (xeOld == null)
                    xeDb.AppendChild(xe);
                else if (sKey == "id")
                    xeDb.ReplaceChild(xe, xeOld);
                else if (xe.HasChildNodes && xeOld.HasChildNodes)
                    Merge(xeOld, xe);
                else if (xe.OuterXml != xeOld.OuterXml)
                    xeDb.AppendChild(xe);
            }
        }

        /// <summary>A copy of the Spots or Redlining element in the data file, without the import's Sel, Status and layer elements.</summary>
        private XmlElement CopyVectors(XmlElement xeIn)
        {
            XmlElement xeCopy = (XmlElement)m_Db.Document.ImportNode(xeIn, true);
            xeCopy.RemoveAttribute("Sel");
            xeCopy.RemoveAttribute("Status");
            foreach (XmlElement xeSvg in Children(xeCopy, SvgNs, "svg"))
                foreach (XmlElement xeLayer in Children(xeSvg, SvgNs, "g"))
                    if (xeLayer.GetAttribute("class", VdbNs) == "layer")
                        xeSvg.RemoveChild(xeLayer);
            return xeCopy;
        }

        /// <summary>
        /// Imports the links. A document written has the object links of the import (and, when
        /// its spots were replaced in full, its spot links too); a spot link replaces the
        /// database's of that spot; the other links are added, once. Spot links to spots that
        /// a written document no longer has go.
        /// </summary>
        private void ImportLinks(XmlElement xeHDB)
        {
            foreach (KeyValuePair<string, bool> doc in m_WrittenDocs)
                foreach (XmlElement xeOld in GetLinks(doc.Key, doc.Value))
                    xeOld.ParentNode.RemoveChild(xeOld);
            foreach (XmlElement xeLink in xeHDB.SelectNodes("Links/ObjDocLinks/Link"))
            {
                string sId = ((XmlElement)xeLink.SelectSingleNode("LogDoc")).GetAttribute("ID");
                DataObject o = GetLinkedObject(xeLink, sId);
                if (!GetLinks(sId, false).Exists(xeOld => Refers((XmlElement)xeOld.SelectSingleNode("DBObject"), o)))
                    AddLink("ObjDocLinks", (XmlElement)xeLink.SelectSingleNode("LogDoc"), o);
            }
            foreach (XmlElement xeLink in xeHDB.SelectNodes("Links/SpotObjLinks/Link"))
            {
                XmlElement xeSpot = (XmlElement)xeLink.SelectSingleNode("Spot");
                string sId = xeSpot.GetAttribute("LogDocID");
                DataObject o = GetLinkedObject(xeLink, sId);
                bool fSame = false;
                foreach (XmlElement xeOld in GetSpotLinks(sId))
                    if (((XmlElement)xeOld.SelectSingleNode("Spot")).GetAttribute("SpotID") == xeSpot.GetAttribute("SpotID"))
                    {
                        if (Refers((XmlElement)xeOld.SelectSingleNode("DBObject"), o) && !fSame)
                            fSame = true;
                        else
                            xeOld.ParentNode.RemoveChild(xeOld);
                    }
                if (!fSame)
                    AddLink("SpotObjLinks", xeSpot, o);
            }
            foreach (string sId in m_WrittenDocs.Keys)
            {
                XmlElement xeDoc = m_Db.FindDocument(sId);
                foreach (XmlElement xeOld in GetSpotLinks(sId))
                {
                    string sSpotId = ((XmlElement)xeOld.SelectSingleNode("Spot")).GetAttribute("SpotID");
                    if (!Children(xeDoc, null, "PhysDoc").Exists(xePhys => HasSpot(xePhys["Spots"], sSpotId)))
                        xeOld.ParentNode.RemoveChild(xeOld);
                }
            }
        }

        private static bool HasSpot(XmlElement xeSpots, string sSpotId)
        {
            if (xeSpots != null)
                foreach (XmlElement xeSvg in Children(xeSpots, SvgNs, "svg"))
                    foreach (XmlElement xeLayer in Children(xeSvg, SvgNs, "g"))
                        if (Children(xeLayer, SvgNs, "g").Exists(x => x.GetAttribute("id") == sSpotId))
                            return true;
            return false;
        }

        /// <summary>The object the link's DBObject names by its primary key; throws when the database lacks it or the document sId.</summary>
        private DataObject GetLinkedObject(XmlElement xeLink, string sId)
        {
            if (m_Db.FindDocument(sId) == null)
                throw new InvalidDataException("A link names the document '" + sId + "', which the database does not hold.");
            XmlElement xeObj = (XmlElement)xeLink.SelectSingleNode("DBObject");
            ObjType ot = GetObjType(xeObj.GetAttribute("Type"));
            DataObject o = m_Db.FindObject(ot, ot.GetKeyDef(), GetKeyValues(xeObj, ot, true));
            if (o == null)
                throw new InvalidDataException("A link of the document '" + sId + "' names an object of type '" + ot.GetName() + "' that the database does not hold.");
            return o;
        }

        /// <summary>The database's object links of the document sId, with fSpotsToo also its spot links.</summary>
        private List<XmlElement> GetLinks(string sId, bool fSpotsToo)
        {
            List<XmlElement> links = new List<XmlElement>();
            foreach (XmlElement xeLink in m_Db.Document.SelectNodes("/HDocData/Links/ObjDocLinks/Link"))
                if (((XmlElement)xeLink.SelectSingleNode("LogDoc")).GetAttribute("ID") == sId)
                    links.Add(xeLink);
            if (fSpotsToo)
                links.AddRange(GetSpotLinks(sId));
            return links;
        }

        /// <summary>The database's spot links of the document sId.</summary>
        private List<XmlElement> GetSpotLinks(string sId)
        {
            List<XmlElement> links = new List<XmlElement>();
            foreach (XmlElement xeLink in m_Db.Document.SelectNodes("/HDocData/Links/SpotObjLinks/Link"))
                if (((XmlElement)xeLink.SelectSingleNode("Spot")).GetAttribute("LogDocID") == sId)
                    links.Add(xeLink);
            return links;
        }

        /// <summary>Adds a link of the document (xeDocRef: its LogDoc or Spot element) to o, which names it by its primary key.</summary>
        private void AddLink(string sKind, XmlElement xeDocRef, DataObject o)
        {
            XmlDocument xd = m_Db.Document;
            XmlElement xeLink = (XmlElement)m_Db.GetSection("Links/" + sKind).AppendChild(xd.CreateElement("Link"));
            XmlElement xeRef = (XmlElement)xeLink.AppendChild(xd.CreateElement(xeDocRef.Name));
            foreach (XmlAttribute xa in xeDocRef.Attributes)
                xeRef.SetAttribute(xa.Name, xa.Value);
            XmlElement xeObj = (XmlElement)xeLink.AppendChild(xd.CreateElement("DBObject"));
            xeObj.SetAttribute("Type", o.Type.GetName());
            KeyDef kd = o.Type.GetKeyDef();
            for (int i = 1; i <= kd.Count; i++)
            {
                XmlElement xeAttr = (XmlElement)xeObj.AppendChild(xd.CreateElement("ObjectAttr"));
                xeAttr.SetAttribute("Name", kd.Item(i).GetName());
                xeAttr.SetAttribute("Value", o.GetValue(kd.Item(i).GetName()) ?? "");
            }
        }

        /// <summary>Whether the link's DBObject names the object o.</summary>
        private static bool Refers(XmlElement xeObj, DataObject o)
        {
            return xeObj != null && string.Equals(xeObj.GetAttribute("Type"), o.Type.GetName(), StringComparison.OrdinalIgnoreCase)
                && o.HasKeyValues(o.Type.GetKeyDef(), GetKeyValues(xeObj, o.Type, false));
        }

        private ObjType GetObjType(string sName)
        {
            ObjType ot = m_Db.TreeDef.GetObjTypes().Item(sName);
            if (ot == null)
                throw new InvalidDataException("The database has no object type '" + sName + "'.");
            return ot;
        }

        /// <summary>The values of the type's primary key that the element's ObjectAttr hold; with fRequired, throws when one is missing.</summary>
        private static List<string> GetKeyValues(XmlElement xe, ObjType ot, bool fRequired)
        {
            List<string> values = new List<string>();
            KeyDef kd = ot.GetKeyDef();
            for (int i = 1; i <= kd.Count; i++)
            {
                XmlElement xeAttr = GetNamedChild(xe, "ObjectAttr", kd.Item(i).GetName(), false);
                if (fRequired && (xeAttr == null || xeAttr.GetAttribute("Value").Length == 0))
                    throw new InvalidDataException("An object of type '" + ot.GetName() + "' holds no value of its key field '" + kd.Item(i).GetName() + "'.");
                values.Add(xeAttr == null ? "" : xeAttr.GetAttribute("Value"));
            }
            return values;
        }

        /// <summary>The child sElement whose Name is sName (case ignored), added when there is none and fAdd.</summary>
        private static XmlElement GetNamedChild(XmlElement xeParent, string sElement, string sName, bool fAdd = true)
        {
            XmlElement xe = Children(xeParent, null, sElement).Find(x => string.Equals(x.GetAttribute("Name"), sName, StringComparison.OrdinalIgnoreCase));
            if (xe == null && fAdd)
            {
                xe = (XmlElement)xeParent.AppendChild(xeParent.OwnerDocument.CreateElement(sElement));
                xe.SetAttribute("Name", sName);
            }
            return xe;
        }

        /// <summary>The child elements of that namespace (null: any) and local name (null: any).</summary>
        private static List<XmlElement> Children(XmlNode xnParent, string sNs, string sName)
        {
            List<XmlElement> children = new List<XmlElement>();
            foreach (XmlNode xn in xnParent.ChildNodes)
                if (xn is XmlElement xe && (sNs == null || xe.NamespaceURI == sNs) && (sName == null || xe.LocalName == sName))
                    children.Add(xe);
            return children;
        }
    }
}
