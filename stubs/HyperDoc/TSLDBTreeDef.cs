// Stand-in for the TSLDBTreeDef type library (the HyperDoc host's definitions of object types,
// their keys and attributes, and hierarchies): the definitions of the database stand-in
// (HyperDoc.Database), read from its data file, where they stand in the shapes ExportCfgXML
// writes them in (ObjectTypes/ObjectType and Hierarchies/Hierarchy/ObjectClass).
using System;
using System.Collections.Generic;
using System.Xml;

namespace TSLDBTreeDef
{
    /// <summary>The definitions of one database: its object types and its hierarchies.</summary>
    public class DBTreeDef
    {
        private readonly ObjTypes m_ObjTypes = new ObjTypes();
        private readonly List<TreeDef> m_TreeDefs = new List<TreeDef>();

        internal DBTreeDef(XmlElement xeData, HyperDoc.Database db)
        {
            foreach (XmlElement xe in xeData.SelectNodes("ObjectTypes/ObjectType"))
                m_ObjTypes.m_List.Add(new ObjType(xe, m_ObjTypes));
            foreach (XmlElement xe in xeData.SelectNodes("Hierarchies/Hierarchy"))
                m_TreeDefs.Add(new TreeDef(xe, this, db));
        }

        public ObjTypes GetObjTypes()
        {
            return m_ObjTypes;
        }

        /// <summary>The hierarchies.</summary>
        public List<TreeDef> GetTreeDefs()
        {
            return m_TreeDefs;
        }

        /// <summary>The hierarchy of that name (case ignored), or null.</summary>
        public TreeDef GetTreeDef(string sName)
        {
            return m_TreeDefs.Find(td => string.Equals(td.GetName(), sName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// The HDocCfg element of these definitions, made in xd: the object types with their
        /// display names and document types (lMask bit 1), primary keys (bit 2), form fields
        /// (bit 4) and attributes (bit 8), and the hierarchies with their classes (bit 16).
        /// </summary>
        public XmlElement ExportCfg(XmlDocument xd, int lMask)
        {
            XmlElement xeCfg = xd.CreateElement("HDocCfg");
            if ((lMask & 15) != 0)
            {
                XmlElement xeTypes = (XmlElement)xeCfg.AppendChild(xd.CreateElement("ObjectTypes"));
                foreach (ObjType ot in m_ObjTypes.m_List)
                    xeTypes.AppendChild(ot.ExportCfg(xd, lMask));
            }
            if ((lMask & 16) != 0)
            {
                XmlElement xeTrees = (XmlElement)xeCfg.AppendChild(xd.CreateElement("Hierarchies"));
                foreach (TreeDef td in m_TreeDefs)
                    xeTrees.AppendChild(td.ExportCfg(xd));
            }
            return xeCfg;
        }
    }

    public class ObjTypes
    {
        internal readonly List<ObjType> m_List = new List<ObjType>();

        /// <summary>The object type of that name (case ignored), or null.</summary>
        public ObjType Item(object Index)
        {
            return m_List.Find(ot => string.Equals(ot.GetName(), Convert.ToString(Index), StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>
    /// An object type (a table): its primary key, its form fields and the attributes known on this
    /// level. A type nested in the data file's DOCUMENT type is a document type, with a TypeId.
    /// </summary>
    public class ObjType
    {
        /// <summary>The data type of an attribute the data file declares without one (text).</summary>
        internal const short DefaultDataType = 202;

        private readonly string m_sName = "";
        private readonly string m_sDispName = "";
        private readonly string m_sBaseType = "";
        private readonly string m_sTypeId = "";
        private readonly KeyDef m_KeyDef;
        private readonly List<string> m_FormFields = new List<string>();
        private readonly List<AttribDef> m_Attribs = new List<AttribDef>();
        private readonly List<ObjType> m_DocTypes = new List<ObjType>();
        private readonly ObjTypes m_Owner;

        /// <summary>A type with nothing defined, as Hdoc hands one to ExportCfgXML.</summary>
        public ObjType()
        {
        }

        internal ObjType(XmlElement xe, ObjTypes owner)
        {
            m_Owner = owner;
            m_sName = xe.HasAttribute("TypeName") ? xe.GetAttribute("TypeName") : xe.GetAttribute("TableName");
            m_sDispName = xe.GetAttribute("DisplayName");
            m_sBaseType = xe.GetAttribute("BaseType");
            m_sTypeId = xe.GetAttribute("TypeId");
            foreach (XmlElement xeAttr in xe.SelectNodes("Attributes/Attribute"))
            {
                short iType;
                m_Attribs.Add(new AttribDef(xeAttr.GetAttribute("Name"),
                    short.TryParse(xeAttr.GetAttribute("DataType"), out iType) ? iType : DefaultDataType));
            }
            foreach (XmlElement xeField in xe.SelectNodes("FormFields/FormField"))
                m_FormFields.Add(xeField.GetAttribute("Name"));
            m_KeyDef = KeyDef.Read(this, "PK_" + m_sName, xe.SelectNodes("PrimaryKey/Field"));
            foreach (XmlElement xeDocType in xe.SelectNodes("ObjectType"))
                m_DocTypes.Add(new ObjType(xeDocType, owner));
        }

        /// <summary>The table name (of a document type: its type name).</summary>
        public string GetName()
        {
            return m_sName;
        }

        public string GetDispName()
        {
            return m_sDispName;
        }

        /// <summary>The primary key.</summary>
        public KeyDef GetKeyDef()
        {
            return m_KeyDef;
        }

        /// <summary>The attribute of that name (case ignored) known on this level, or null.</summary>
        public AttribDef Item(object Index)
        {
            return m_Attribs.Find(ad => string.Equals(ad.GetName(), Convert.ToString(Index), StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The type this one is derived from (the data file's BaseType), or null.</summary>
        public ObjType GetBaseType()
        {
            return m_sBaseType.Length == 0 || m_Owner == null ? null : m_Owner.Item(m_sBaseType);
        }

        /// <summary>Makes every form field an attribute known on this level.</summary>
        public void AddAttribDefsFromFormDef()
        {
            foreach (string sField in m_FormFields)
                GetOrAddAttribDef(sField);
        }

        /// <summary>Makes every field of the key an attribute known on this level.</summary>
        public void AddKeyFieldsToObjTypeAttrs(KeyDef kd)
        {
            for (int i = 1; kd != null && i <= kd.Count; i++)
                AddAttribDefOnTheProperLevel(kd.Item(i));
        }

        public void AddAttribDefOnTheProperLevel(AttribDef ad)
        {
            if (Item(ad.GetName()) == null)
                m_Attribs.Add(ad);
        }

        /// <summary>The attribute of that name, added as text when the type doesn't know it yet.</summary>
        internal AttribDef GetOrAddAttribDef(string sName)
        {
            AttribDef ad = Item(sName);
            if (ad == null)
            {
                ad = new AttribDef(sName, DefaultDataType);
                m_Attribs.Add(ad);
            }
            return ad;
        }

        /// <summary>The names of every field: attributes, key fields and form fields.</summary>
        public List<string> GetFieldNames()
        {
            List<string> names = m_Attribs.ConvertAll(ad => ad.GetName());
            for (int i = 1; i <= m_KeyDef.Count; i++)
                names.Add(m_KeyDef.Item(i).GetName());
            names.AddRange(m_FormFields);
            HashSet<string> seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            return names.FindAll(seen.Add);
        }

        internal XmlElement ExportCfg(XmlDocument xd, int lMask)
        {
            XmlElement xe = xd.CreateElement("ObjectType");
            if (m_sTypeId.Length > 0)
            {
                xe.SetAttribute("TypeName", m_sName);
                xe.SetAttribute("TypeId", m_sTypeId);
            }
            else
            {
                xe.SetAttribute("TableName", m_sName);
                xe.SetAttribute("DisplayName", m_sDispName);
            }
            if ((lMask & 2) != 0 && m_KeyDef.Count > 0)
                xe.AppendChild(m_KeyDef.ExportCfg(xd, "PrimaryKey"));
            if ((lMask & 4) != 0)
            {
                XmlElement xeFields = (XmlElement)xe.AppendChild(xd.CreateElement("FormFields"));
                foreach (string sField in m_FormFields)
                    ((XmlElement)xeFields.AppendChild(xd.CreateElement("FormField"))).SetAttribute("Name", sField);
            }
            if ((lMask & 8) != 0)
            {
                XmlElement xeAttrs = (XmlElement)xe.AppendChild(xd.CreateElement("Attributes"));
                foreach (AttribDef ad in m_Attribs)
                {
                    XmlElement xeAttr = (XmlElement)xeAttrs.AppendChild(xd.CreateElement("Attribute"));
                    xeAttr.SetAttribute("Name", ad.GetName());
                    xeAttr.SetAttribute("DataType", ad.GetDataType().ToString());
                }
            }
            foreach (ObjType otDoc in m_DocTypes)
                xe.AppendChild(otDoc.ExportCfg(xd, lMask));
            return xe;
        }
    }

    public class AttribDef
    {
        private readonly string m_sName;
        private readonly short m_iDataType;

        internal AttribDef(string sName, short iDataType)
        {
            m_sName = sName;
            m_iDataType = iDataType;
        }

        public string GetName()
        {
            return m_sName;
        }

        /// <summary>The data type code (as ADO's): 2, 3, 4, 5, 6 and 14 are numeric, 202 is text.</summary>
        public short GetDataType()
        {
            return m_iDataType;
        }

        public bool IsNumeric()
        {
            return Array.IndexOf(new short[] { 2, 3, 4, 5, 6, 14 }, m_iDataType) >= 0;
        }
    }

    /// <summary>A form field of an object type; the host's interop names it as a type only.</summary>
    public class FormFldDef
    {
    }

    /// <summary>The fields of a primary or foreign key, 1-based.</summary>
    public class KeyDef
    {
        private readonly string m_sName;
        private readonly List<AttribDef> m_Fields = new List<AttribDef>();

        private KeyDef(string sName)
        {
            m_sName = sName;
        }

        /// <summary>The key of the Field elements' names, each an attribute of ot.</summary>
        internal static KeyDef Read(ObjType ot, string sName, XmlNodeList xnlFields)
        {
            KeyDef kd = new KeyDef(sName);
            foreach (XmlElement xeField in xnlFields)
                kd.m_Fields.Add(ot == null ? new AttribDef(xeField.GetAttribute("Name"), ObjType.DefaultDataType) : ot.GetOrAddAttribDef(xeField.GetAttribute("Name")));
            return kd;
        }

        /// <summary>The name of the key's field (of several fields: their names joined by commas).</summary>
        public string GetName()
        {
            return m_Fields.Count == 0 ? m_sName : string.Join(",", m_Fields.ConvertAll(ad => ad.GetName()));
        }

        /// <summary>The field at that 1-based position, or of that name.</summary>
        public AttribDef Item(object Index)
        {
            if (Index is string sName)
                return m_Fields.Find(ad => string.Equals(ad.GetName(), sName, StringComparison.OrdinalIgnoreCase));
            return m_Fields[Convert.ToInt32(Index) - 1];
        }

        public int Count
        {
            get { return m_Fields.Count; }
        }

        internal XmlElement ExportCfg(XmlDocument xd, string sElementName)
        {
            XmlElement xe = xd.CreateElement(sElementName);
            foreach (AttribDef ad in m_Fields)
                ((XmlElement)xe.AppendChild(xd.CreateElement("Field"))).SetAttribute("Name", ad.GetName());
            return xe;
        }
    }

    /// <summary>
    /// A hierarchy: its object classes, each below its parent class. A class's objects are those
    /// of the object type of the same name; each lies below the object of the parent class whose
    /// primary key equals its foreign key, and those of a class below the root, below the root.
    /// </summary>
    public class TreeDef
    {
        private readonly string m_sName = "";
        private readonly ObjClses m_Classes = new ObjClses();
        private readonly HyperDoc.Database m_Db;

        /// <summary>A hierarchy with nothing defined, as Hdoc hands one to ExportCfgXML.</summary>
        public TreeDef()
        {
        }

        internal TreeDef(XmlElement xe, DBTreeDef def, HyperDoc.Database db)
        {
            m_sName = xe.GetAttribute("Name");
            m_Db = db;
            foreach (XmlElement xeCls in xe.SelectNodes("ObjectClass"))
                m_Classes.m_List.Add(new ObjCls(xeCls, this, def.GetObjTypes().Item(xeCls.GetAttribute("Name"))));
        }

        public string GetName()
        {
            return m_sName;
        }

        public ObjClses GetAllClasses()
        {
            return m_Classes;
        }

        public HyperDoc.Database Database
        {
            get { return m_Db; }
        }

        /// <summary>The class with no parent class.</summary>
        public ObjCls GetRootClass()
        {
            return m_Classes.m_List.Find(oc => oc.GetParentName().Length == 0);
        }

        /// <summary>The classes whose parent class is oc.</summary>
        public List<ObjCls> GetChildClasses(ObjCls oc)
        {
            return m_Classes.m_List.FindAll(c => string.Equals(c.GetParentName(), oc.GetName(), StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The classes of the object type ot.</summary>
        public List<ObjCls> GetClassesOfType(ObjType ot)
        {
            return m_Classes.m_List.FindAll(c => c.GetObjType() == ot);
        }

        internal XmlElement ExportCfg(XmlDocument xd)
        {
            XmlElement xe = xd.CreateElement("Hierarchy");
            xe.SetAttribute("Name", m_sName);
            // The hierarchy's table name: the name in upper case, as MatchingNode looks it up.
            xe.SetAttribute("TableName", m_sName.ToUpperInvariant());
            foreach (ObjCls oc in m_Classes.m_List)
                xe.AppendChild(oc.ExportCfg(xd));
            return xe;
        }
    }

    /// <summary>The object classes of a hierarchy.</summary>
    public class ObjClses
    {
        internal readonly List<ObjCls> m_List = new List<ObjCls>();

        /// <summary>The class of that name (case ignored), or null.</summary>
        public ObjCls Item(object Index)
        {
            return m_List.Find(oc => string.Equals(oc.GetName(), Convert.ToString(Index), StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>
    /// An object class of a hierarchy: the root class carries the DisplayName, LabelText and
    /// RootLabel of the hierarchy's root; every other class names its parent class and the
    /// foreign key that holds the parent object's primary key.
    /// </summary>
    public class ObjCls
    {
        internal static readonly string[] LabelNames = { "DisplayName", "LabelText", "RootLabel" };

        private readonly XmlElement m_xeDef;
        private readonly TreeDef m_Tree;
        private readonly ObjType m_ObjType;
        private readonly KeyDef m_ForeignKey;

        internal ObjCls(XmlElement xe, TreeDef td, ObjType ot)
        {
            m_xeDef = xe;
            m_Tree = td;
            m_ObjType = ot;
            m_ForeignKey = KeyDef.Read(ot, "FK_" + xe.GetAttribute("Name"), xe.SelectNodes("ForeignKey/Field"));
        }

        public string GetName()
        {
            return m_xeDef.GetAttribute("Name");
        }

        /// <summary>The foreign key to the parent class's object.</summary>
        public KeyDef GetForeignKeyDef()
        {
            return m_ForeignKey;
        }

        /// <summary>The name of the parent class; empty for the root class.</summary>
        public string GetParentName()
        {
            return m_xeDef.GetAttribute("Parent");
        }

        /// <summary>The object type of the class's objects; null for the root class.</summary>
        public ObjType GetObjType()
        {
            return m_ObjType;
        }

        public TreeDef GetTreeDef()
        {
            return m_Tree;
        }

        /// <summary>The class's label attribute of that name (DisplayName, LabelText or RootLabel).</summary>
        public string GetLabel(string sName)
        {
            return m_xeDef.GetAttribute(sName);
        }

        internal XmlElement ExportCfg(XmlDocument xd)
        {
            XmlElement xe = xd.CreateElement("ObjectClass");
            xe.SetAttribute("Name", GetName());
            if (GetParentName().Length > 0)
                xe.SetAttribute("Parent", GetParentName());
            foreach (string sLabel in LabelNames)
                if (m_xeDef.HasAttribute(sLabel))
                    xe.SetAttribute(sLabel, m_xeDef.GetAttribute(sLabel));
            if (m_ForeignKey.Count > 0)
                xe.AppendChild(m_ForeignKey.ExportCfg(xd, "ForeignKey"));
            return xe;
        }
    }
}
