// Stand-in for the rows of the HyperDoc database and their places in its hierarchies: the
// objects of the database stand-in's data file (Database.cs), which DalriLio's DBObject and
// HObject stand-ins hand to the project's code, and their export in the HDocDatabase XML format.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using TSLDBTreeDef;

namespace HyperDoc
{
    /// <summary>One object: a DBObject element of the data file, of the object type it names.</summary>
    public class DataObject
    {
        private readonly XmlElement m_xe;
        private readonly ObjType m_Type;

        internal DataObject(XmlElement xe, ObjType ot)
        {
            m_xe = xe;
            m_Type = ot;
        }

        public ObjType Type
        {
            get { return m_Type; }
        }

        public XmlElement Element
        {
            get { return m_xe; }
        }

        /// <summary>The value of the field (name without regard to case), or null when the object holds none.</summary>
        public string GetValue(string sName)
        {
            foreach (XmlElement xe in m_xe.SelectNodes("ObjectAttr"))
                if (string.Equals(xe.GetAttribute("Name"), sName, StringComparison.OrdinalIgnoreCase))
                    return xe.GetAttribute("Value");
            return null;
        }

        /// <summary>Sets the field's value (name without regard to case), adding the field when the object holds none.</summary>
        public void SetValue(string sName, string sValue)
        {
            foreach (XmlElement xe in m_xe.SelectNodes("ObjectAttr"))
                if (string.Equals(xe.GetAttribute("Name"), sName, StringComparison.OrdinalIgnoreCase))
                {
                    xe.SetAttribute("Value", sValue);
                    return;
                }
            XmlElement xeAttr = (XmlElement)m_xe.AppendChild(m_xe.OwnerDocument.CreateElement("ObjectAttr"));
            xeAttr.SetAttribute("Name", sName);
            xeAttr.SetAttribute("Value", sValue);
        }

        /// <summary>Whether the type has a field of that name or the object holds a value for it.</summary>
        public bool HasField(string sName)
        {
            return m_Type.GetFieldNames().Exists(s => string.Equals(s, sName, StringComparison.OrdinalIgnoreCase)) || GetValue(sName) != null;
        }

        /// <summary>The values of the key's fields, in order (empty for a field with no value).</summary>
        public List<string> GetKeyValues(KeyDef kd)
        {
            List<string> values = new List<string>();
            for (int i = 1; i <= kd.Count; i++)
                values.Add(GetValue(kd.Item(i).GetName()) ?? "");
            return values;
        }

        /// <summary>Whether the key's fields hold the values, in order.</summary>
        public bool HasKeyValues(KeyDef kd, IList values)
        {
            if (kd.Count == 0 || values.Count < kd.Count)
                return false;
            for (int i = 1; i <= kd.Count; i++)
                if (!Database.Meets(GetValue(kd.Item(i).GetName()), 0, Convert.ToString(values[i - 1]), kd.Item(i).IsNumeric()))
                    return false;
            return true;
        }

        /// <summary>
        /// The element sElementName, made in xd, with sTypeAttr naming the object's type and an
        /// ObjectAttr for each field that holds a value; with fExportNulls also for every other
        /// field of the type, with an empty Value.
        /// </summary>
        public XmlElement Export(XmlDocument xd, string sElementName, string sTypeAttr, bool fExportNulls)
        {
            XmlElement xeObj = xd.CreateElement(sElementName);
            xeObj.SetAttribute(sTypeAttr, m_Type.GetName());
            List<string> names = new List<string>();
            foreach (XmlElement xe in m_xe.SelectNodes("ObjectAttr"))
                if (fExportNulls || xe.GetAttribute("Value").Length > 0)
                    names.Add(xe.GetAttribute("Name"));
            if (fExportNulls)
                names.AddRange(m_Type.GetFieldNames().FindAll(s => GetValue(s) == null));
            foreach (string sName in names)
            {
                XmlElement xeAttr = (XmlElement)xeObj.AppendChild(xd.CreateElement("ObjectAttr"));
                xeAttr.SetAttribute("Name", sName);
                xeAttr.SetAttribute("Value", GetValue(sName) ?? "");
            }
            return xeObj;
        }
    }

    /// <summary>
    /// A place in a hierarchy: its root, or an object of one of its classes, which lies below the
    /// object of the parent class whose primary key its foreign key holds.
    /// </summary>
    public class TreeNode
    {
        private readonly TreeDef m_Tree;
        private readonly ObjCls m_Class;
        private readonly DataObject m_Object;

        private TreeNode(TreeDef td, ObjCls oc, DataObject o)
        {
            m_Tree = td;
            m_Class = oc;
            m_Object = o;
        }

        public static TreeNode GetRoot(TreeDef td)
        {
            return new TreeNode(td, td.GetRootClass(), null);
        }

        /// <summary>The object's place in the hierarchy, or null when it has none there.</summary>
        public static TreeNode Find(TreeDef td, DataObject o)
        {
            foreach (ObjCls oc in td.GetClassesOfType(o.Type))
            {
                TreeNode node = new TreeNode(td, oc, o);
                TreeNode up = node;
                while (up != null && !up.IsRoot)
                    up = up.GetParent();
                if (up != null)
                    return node;
            }
            return null;
        }

        public TreeDef Tree
        {
            get { return m_Tree; }
        }

        public ObjCls Class
        {
            get { return m_Class; }
        }

        /// <summary>The object; null at the root.</summary>
        public DataObject Object
        {
            get { return m_Object; }
        }

        public bool IsRoot
        {
            get { return m_Object == null; }
        }

        /// <summary>The place above; null at the root, or when no object holds the foreign key's values.</summary>
        public TreeNode GetParent()
        {
            if (IsRoot)
                return null;
            ObjCls ocParent = m_Tree.GetAllClasses().Item(m_Class.GetParentName());
            if (ocParent == null)
                return null;
            if (ocParent.GetParentName().Length == 0)
                return GetRoot(m_Tree);
            ObjType otParent = ocParent.GetObjType();
            DataObject oParent = m_Tree.Database.FindObject(otParent, otParent.GetKeyDef(), m_Object.GetKeyValues(m_Class.GetForeignKeyDef()));
            return oParent == null ? null : new TreeNode(m_Tree, ocParent, oParent);
        }

        /// <summary>The places directly below, class by class, each in the data file's order.</summary>
        public List<TreeNode> GetChildren()
        {
            List<TreeNode> children = new List<TreeNode>();
            List<string> key = IsRoot ? null : m_Object.GetKeyValues(m_Class.GetObjType().GetKeyDef());
            foreach (ObjCls oc in m_Tree.GetChildClasses(m_Class))
                foreach (DataObject o in m_Tree.Database.GetObjects(oc.GetObjType()))
                    if (IsRoot || o.HasKeyValues(oc.GetForeignKeyDef(), key))
                        children.Add(new TreeNode(m_Tree, oc, o));
            return children;
        }

        /// <summary>
        /// The HObject element of this place, made in xd, with lDownLevels levels below it (-1:
        /// all). The root is written as class Root with its class's labels; an object with its
        /// class and its ObjectAttr (see DataObject.Export).
        /// </summary>
        public XmlElement Export(XmlDocument xd, int lDownLevels, bool fExportNulls)
        {
            XmlElement xe;
            if (IsRoot)
            {
                xe = xd.CreateElement("HObject");
                xe.SetAttribute("Class", "Root");
                foreach (string sLabel in ObjCls.LabelNames)
                    xe.SetAttribute(sLabel, m_Class.GetLabel(sLabel));
            }
            else
            {
                xe = m_Object.Export(xd, "HObject", "Class", fExportNulls);
                xe.SetAttribute("Class", m_Class.GetName());
            }
            if (lDownLevels != 0)
                foreach (TreeNode child in GetChildren())
                    xe.AppendChild(child.Export(xd, lDownLevels - 1, fExportNulls));
            return xe;
        }
    }
}
