// Stand-in for the Replicator ReplicationProfile component of the HyperDoc host: a replication
// profile that, on Execute, writes an export package of the database stand-in (HyperDoc.Database,
// reached through the session's DBA) into the destination folder:
//   the package file (SetDestinationTypeFile's sPackage): <Package><file type="HDocData" name=".."/>
//     <file type="Spots" name="...tvd"/>..</Package>;
//   the HDocData file: <HDocDatabase version="1.0"><ObjectTypes><ObjectType TableName DisplayName>
//     <DBObject Type><ObjectAttr Name Value/>..</DBObject>..</ObjectType></ObjectTypes>
//     <LogDocs>(the documents linked to those objects, each Spots as <Spots File="...tvd"/>)</LogDocs>
//     <Links>(the links between them)</Links></HDocDatabase>;
//   one drawing file (.tvd, the Spots element as the TSLVDB stand-in reads it) per Spots.
// The objects are those of the content's ObjectList (ObjectType Name, DBObject with the key's
// ObjectAttr) in its hierarchy, or the hierarchy's root with option AllObjects 1; option SubTrees 1
// adds the objects below them, FullParentData 1 those above, and Spots 0 leaves the spots out. The
// stand-in always exports in full (no filter, not incremental) and only the members Hdoc calls
// work. Execute is False for a hierarchy or object type the database doesn't know.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using HDocBase;
using HyperDoc;
using MSXML2;
using TSLDBTreeDef;

namespace Replicator
{
    public class ReplicationProfileStandIn : ReplicationProfile
    {
        private const string HDocDataFile = "HDocData.xml";

        private readonly XmlDocument m_Content = new XmlDocument();
        private readonly Dictionary<string, string> m_Options = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private string m_sDir = "";
        private string m_sPackage = "";

        private string Option(string sName)
        {
            string sVal;
            return m_Options.TryGetValue(sName, out sVal) ? sVal : "0";
        }

        /// <summary>
        /// Adds the DBObject elements of the objects to export in the hierarchy td (see the top);
        /// False when the ObjectList names an object type the database doesn't know.
        /// </summary>
        private bool AddObjects(Database db, TreeDef td, List<XmlElement> objects)
        {
            List<HyperDoc.TreeNode> starts = new List<HyperDoc.TreeNode>();
            if (Option("AllObjects") == "1")
                starts.Add(HyperDoc.TreeNode.GetRoot(td));
            else
                foreach (XmlElement xeType in m_Content.SelectNodes("//ObjectList/ObjectType"))
                {
                    ObjType ot = db.TreeDef.GetObjTypes().Item(xeType.GetAttribute("Name"));
                    if (ot == null)
                        return false;
                    foreach (XmlElement xeObj in xeType.SelectNodes("DBObject"))
                    {
                        DataObject o = db.FindObject(ot, xeObj);
                        HyperDoc.TreeNode node = o == null ? null : HyperDoc.TreeNode.Find(td, o);
                        if (node != null)
                            starts.Add(node);
                    }
                }
            foreach (HyperDoc.TreeNode start in starts)
            {
                AddBranch(start, Option("SubTrees") == "1", objects);
                for (HyperDoc.TreeNode up = start.GetParent(); up != null && Option("FullParentData") == "1"; up = up.GetParent())
                    AddBranch(up, false, objects);
            }
            return true;
        }

        private static void AddBranch(HyperDoc.TreeNode node, bool fSubTree, List<XmlElement> objects)
        {
            if (!node.IsRoot && !objects.Contains(node.Object.Element))
                objects.Add(node.Object.Element);
            if (fSubTree || node.IsRoot)
                foreach (HyperDoc.TreeNode child in node.GetChildren())
                    AddBranch(child, fSubTree, objects);
        }

        /// <summary>Whether the link's DBObject is one of the objects exported.</summary>
        private static bool IsExported(Database db, XmlElement xeLink, List<XmlElement> objects)
        {
            XmlElement xeObj = (XmlElement)xeLink.SelectSingleNode("DBObject");
            ObjType ot = db.TreeDef.GetObjTypes().Item(xeObj.GetAttribute("Type"));
            DataObject o = ot == null ? null : db.FindObject(ot, xeObj);
            return o != null && objects.Contains(o.Element);
        }

        /// <summary>Adds a copy of the document, each of its Spots written to a drawing file (or left out with option Spots 0).</summary>
        private void AddDocument(XmlElement xeDocs, XmlElement xeDoc, XmlElement xePkg)
        {
            XmlElement xeCopy = (XmlElement)xeDocs.AppendChild(xeDocs.OwnerDocument.ImportNode(xeDoc, true));
            int n = 0;
            foreach (XmlElement xeSpots in xeCopy.SelectNodes("PhysDoc/Spots"))
            {
                if (Option("Spots") == "1")
                {
                    XmlElement xeRef = xeDocs.OwnerDocument.CreateElement("Spots");
                    string sFile = string.Join("_", xeDoc.GetAttribute("ID").Split(Path.GetInvalidFileNameChars())) + "_" + (++n) + ".tvd";
                    XmlDocument xdDrawing = new XmlDocument();
                    xdDrawing.AppendChild(xdDrawing.ImportNode(xeSpots, true));
                    xdDrawing.Save(Path.Combine(m_sDir, sFile));
                    AddFile(xePkg, "Spots", sFile);
                    xeRef.SetAttribute("File", sFile);
                    xeSpots.ParentNode.ReplaceChild(xeRef, xeSpots);
                }
                else
                    xeSpots.ParentNode.RemoveChild(xeSpots);
            }
        }

        private static void AddFile(XmlElement xePkg, string sType, string sName)
        {
            XmlElement xeFile = (XmlElement)xePkg.AppendChild(xePkg.OwnerDocument.CreateElement("file"));
            xeFile.SetAttribute("type", sType);
            xeFile.SetAttribute("name", sName);
        }

        public void SetAllContent(IXMLDOMElement xe)
        {
            throw new NotImplementedException();
        }

        public IXMLDOMElement GetAllContent()
        {
            throw new NotImplementedException();
        }

        public void SetAllContentXML(ref string sXML)
        {
            m_Content.LoadXml(sXML);
        }

        public string GetAllContentXML()
        {
            throw new NotImplementedException();
        }

        public IXMLDOMDocument2 GetProfileDoc()
        {
            throw new NotImplementedException();
        }

        public void SetProfileDoc(IXMLDOMDocument2 xdProfile)
        {
            throw new NotImplementedException();
        }

        public void SetOption(string sName, string sVal, ParamsSide psSide)
        {
            m_Options[sName] = sVal;
        }

        public string GetOption(string sName, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void SetHierarchies(ref string[] sHierNames, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public string[] GetHierarchies(ref ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void SetObjectList(string ObjSetID, ref string[] ObjIDs, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void GetObjectList(ref string ObjSetID, ref string[] ObjIDs, object psSide)
        {
            throw new NotImplementedException();
        }

        public void SetDestinationTypeHTTP(string sURL, string sUser, string sPwd, string sSaveSignature, string sConnection, string sFilter, string sRefSign)
        {
            throw new NotImplementedException();
        }

        public string GetDestinationType()
        {
            throw new NotImplementedException();
        }

        public void GetDestinationTypeHTTP(ref string sURL, ref string sUser, ref string sPwd, ref string sSaveSignature, ref string sConnection, ref string sFilter, ref string sRefSign)
        {
            throw new NotImplementedException();
        }

        public void SetDestinationTypeFile(string sDir, string sSaveSignature, string sPackage, string sFilter, string sRefSign)
        {
            m_sDir = sDir;
            m_sPackage = Path.Combine(sDir, sPackage);
        }

        public void GetDestinationTypeFile(ref string sDir, ref string sSaveSignature, ref string sPackage, ref string sFilter, ref string sRefSign)
        {
            throw new NotImplementedException();
        }

        public void SetIncremental(bool fIncremental)
        {
            // A full export, always.
        }

        public bool GetIncremental()
        {
            throw new NotImplementedException();
        }

        public void SetFilter(bool fFilter)
        {
            // No filter, always.
        }

        public bool GetFilter()
        {
            throw new NotImplementedException();
        }

        public bool GetUserInput(object frmParent)
        {
            throw new NotImplementedException();
        }

        public bool GetUserPersonalizedInput(Base HDBase, object frmParent)
        {
            throw new NotImplementedException();
        }

        public bool Execute(Base HDBase, object psSide)
        {
            Database db = ((TSLDBA.DBA)HDBase.GetDBA()).Database;
            XmlDocument xdData = new XmlDocument();
            XmlElement xeData = (XmlElement)xdData.AppendChild(xdData.CreateElement("HDocDatabase"));
            xeData.SetAttribute("version", "1.0");
            XmlElement xeTypes = (XmlElement)xeData.AppendChild(xdData.CreateElement("ObjectTypes"));
            List<XmlElement> objects = new List<XmlElement>();
            foreach (XmlElement xeHier in m_Content.SelectNodes("//Hierarchies/Hierarchy"))
            {
                TreeDef td = db.TreeDef.GetTreeDef(xeHier.GetAttribute("Name"));
                if (td == null || !AddObjects(db, td, objects))
                    return false;
            }
            foreach (XmlElement xeObj in objects)
            {
                string sType = xeObj.GetAttribute("Type");
                XmlElement xeType = (XmlElement)xeTypes.SelectSingleNode("ObjectType[@TableName='" + sType + "']");
                if (xeType == null)
                {
                    xeType = (XmlElement)xeTypes.AppendChild(xdData.CreateElement("ObjectType"));
                    xeType.SetAttribute("TableName", sType);
                    xeType.SetAttribute("DisplayName", db.TreeDef.GetObjTypes().Item(sType).GetDispName());
                }
                xeType.AppendChild(xdData.ImportNode(xeObj, true));
            }
            XmlDocument xdPkg = new XmlDocument();
            XmlElement xePkg = (XmlElement)xdPkg.AppendChild(xdPkg.CreateElement("Package"));
            AddFile(xePkg, "HDocData", HDocDataFile);
            XmlElement xeDocs = (XmlElement)xeData.AppendChild(xdData.CreateElement("LogDocs"));
            XmlElement xeLinks = (XmlElement)xeData.AppendChild(xdData.CreateElement("Links"));
            XmlElement xeObjDocLinks = (XmlElement)xeLinks.AppendChild(xdData.CreateElement("ObjDocLinks"));
            XmlElement xeSpotObjLinks = (XmlElement)xeLinks.AppendChild(xdData.CreateElement("SpotObjLinks"));
            foreach (XmlElement xeLink in db.Document.SelectNodes("/HDocData/Links/ObjDocLinks/Link"))
            {
                XmlElement xeDoc = db.FindDocument(((XmlElement)xeLink.SelectSingleNode("LogDoc")).GetAttribute("ID"));
                if (xeDoc == null || !IsExported(db, xeLink, objects))
                    continue;
                xeObjDocLinks.AppendChild(xdData.ImportNode(xeLink, true));
                if (xeDocs.SelectSingleNode("LogDoc[@ID='" + xeDoc.GetAttribute("ID") + "']") == null)
                    AddDocument(xeDocs, xeDoc, xePkg);
            }
            foreach (XmlElement xeLink in db.Document.SelectNodes("/HDocData/Links/SpotObjLinks/Link"))
                if (xeDocs.SelectSingleNode("LogDoc[@ID='" + ((XmlElement)xeLink.SelectSingleNode("Spot")).GetAttribute("LogDocID") + "']") != null && IsExported(db, xeLink, objects))
                    xeSpotObjLinks.AppendChild(xdData.ImportNode(xeLink, true));
            xdData.Save(Path.Combine(m_sDir, HDocDataFile));
            xdPkg.Save(m_sPackage);
            return true;
        }

        public string GetID()
        {
            throw new NotImplementedException();
        }

        public void SetID(string sID)
        {
            throw new NotImplementedException();
        }

        public string GetDescription()
        {
            throw new NotImplementedException();
        }

        public void SetDescription(string sDescription)
        {
            throw new NotImplementedException();
        }

        public bool What2AskFor(ref bool fIncremental, ref bool fFilter, ref bool fUser, ref bool fPwd, ref bool fOptions, ref bool fURL, ref bool fConnection, ref bool fObjectList, ref bool fHierarchies, ref bool fFilterString, ref bool fRefSignatureString, ref bool fDirectory, ref bool fPackageName)
        {
            throw new NotImplementedException();
        }

        public bool AckRequired()
        {
            throw new NotImplementedException();
        }

        public void SetAckRequired(bool fAck)
        {
            throw new NotImplementedException();
        }

        public string GetReplicationMessages()
        {
            throw new NotImplementedException();
        }

        public void SetHierarchiesV(ref object sHierNamesV, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void LoadAllContent(string sFile)
        {
            throw new NotImplementedException();
        }

        public void GetDestinationTypeHTTPParam(string sParamName, ref string sParamValue)
        {
            throw new NotImplementedException();
        }
    }
}
