// Stand-in for the DalriLio HObject component of the HyperDoc database: an object's place in a
// hierarchy of the database stand-in (HyperDoc.TreeNode), or the hierarchy's root.
using System;
using System.Xml;
using HyperDoc;
using MSXML2;
using TSLDBTreeDef;

namespace DalriLio
{
    public class HObjectStandIn : HObject
    {
        private readonly TreeNode m_Node;
        private readonly DBTreeStandIn m_Tree;

        public HObjectStandIn(TreeNode node, DBTreeStandIn tree)
        {
            m_Node = node;
            m_Tree = tree;
        }

        public TreeNode Node
        {
            get { return m_Node; }
        }

        public object Init(ref DBTree dbt, ref ObjCls oc, ref HObject Parent, ref object rs)
        {
            throw new NotImplementedException();
        }

        public object InitTemporary(ref DBTree dbt, ref ObjCls oc, ref HObject Parent, ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public bool IsRoot()
        {
            return m_Node.IsRoot;
        }

        public string GetLabel()
        {
            throw new NotImplementedException();
        }

        public bool HasChildren()
        {
            throw new NotImplementedException();
        }

        public bool HasVisibleChildren(ref string sUserName)
        {
            throw new NotImplementedException();
        }

        public VBA.Collection GetChildren(ref _IHierarchyFilter hf, ref bool fLoad)
        {
            throw new NotImplementedException();
        }

        public HObject GetParent()
        {
            TreeNode parent = m_Node.GetParent();
            return parent == null ? null : new HObjectStandIn(parent, m_Tree);
        }

        public DBObject GetDBObject()
        {
            return m_Node.IsRoot ? null : new DBObjectStandIn(m_Node.Object, (DBTreeRunStandIn)m_Tree.GetDBTreeRun());
        }

        public ObjCls GetClass()
        {
            return m_Node.Class;
        }

        public DBTree GetTree()
        {
            return m_Tree;
        }

        public HObject FindInMemory(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public HObject FindInMemoryExAny(ref DBObject dbo, ref ObjCls oc)
        {
            throw new NotImplementedException();
        }

        public void DisconnectParent(ref bool fMeToo)
        {
            throw new NotImplementedException();
        }

        public bool UsesTable(ref string sTable)
        {
            throw new NotImplementedException();
        }

        public void Refresh()
        {
            throw new NotImplementedException();
        }

        public void SelectiveRefresh(ref ObjType ot)
        {
            throw new NotImplementedException();
        }

        public string Marshall()
        {
            throw new NotImplementedException();
        }

        public bool CanLinkHere(ref HObject ho)
        {
            throw new NotImplementedException();
        }

        public void LinkHere(ref HObject ho)
        {
            throw new NotImplementedException();
        }

        public HObject PrepareCopyObject(ref HObject ho)
        {
            throw new NotImplementedException();
        }

        public object get_ClientData(ref string sKey)
        {
            throw new NotImplementedException();
        }

        public void let_ClientData(ref string sKey, object p1)
        {
            throw new NotImplementedException();
        }

        public void set_ClientData(ref string sKey, object p1)
        {
            throw new NotImplementedException();
        }

        public IXMLDOMElement ExportToXML(ref IXMLDOMElement xmlParent, ref bool fWithSubtree, ref bool fExportNulls)
        {
            throw new NotImplementedException();
        }

        public IXMLDOMElement ExportToXMLEx(ref IXMLDOMElement xmlParent, ref int lOptionsMask, ref object vExtra)
        {
            int lDownLevels = (lOptionsMask & (int)HObjectExportXMLMasks.hobjxmlWithSubtree) != 0 ? -1 : 0;
            bool fExportNulls = (lOptionsMask & (int)HObjectExportXMLMasks.hobjxmlExportNulls) != 0;
            return XmlBridge.AppendTo(xmlParent, m_Node.Export(new XmlDocument(), lDownLevels, fExportNulls));
        }

        public bool IsVisible4User(ref string sUserName)
        {
            throw new NotImplementedException();
        }

        public void ExportToSax(IVBSAXContentHandler cnth, int lOptionsMask, ref object vExtra)
        {
            throw new NotImplementedException();
        }
    }
}
