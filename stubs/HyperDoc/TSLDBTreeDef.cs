// Stand-in for the TSLDBTreeDef type library (the HyperDoc host's definitions of object types,
// their keys and attributes, and hierarchies). Its behaviour comes with the database stand-in.
using System;

namespace TSLDBTreeDef
{
    /// <summary>The definitions of one database.</summary>
    public class DBTreeDef
    {
        public ObjTypes GetObjTypes()
        {
            throw new NotImplementedException();
        }
    }

    public class ObjTypes
    {
        /// <summary>The object type of that name, or null.</summary>
        public ObjType Item(object Index)
        {
            throw new NotImplementedException();
        }
    }

    public class ObjType
    {
        public string GetDispName()
        {
            throw new NotImplementedException();
        }

        public KeyDef GetKeyDef()
        {
            throw new NotImplementedException();
        }

        /// <summary>The attribute of that name, or null.</summary>
        public AttribDef Item(object Index)
        {
            throw new NotImplementedException();
        }

        /// <summary>The type this one is derived from, or null.</summary>
        public ObjType GetBaseType()
        {
            throw new NotImplementedException();
        }

        public void AddAttribDefsFromFormDef()
        {
            throw new NotImplementedException();
        }

        public void AddKeyFieldsToObjTypeAttrs(KeyDef kd)
        {
            throw new NotImplementedException();
        }

        public void AddAttribDefOnTheProperLevel(AttribDef ad)
        {
            throw new NotImplementedException();
        }
    }

    public class AttribDef
    {
        public string GetName()
        {
            throw new NotImplementedException();
        }

        /// <summary>The data type code; 4, 5 and 14 are numeric.</summary>
        public short GetDataType()
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>A form field of an object type; the host's interop names it as a type only.</summary>
    public class FormFldDef
    {
    }

    /// <summary>The fields of a primary or foreign key, 1-based.</summary>
    public class KeyDef
    {
        public string GetName()
        {
            throw new NotImplementedException();
        }

        public AttribDef Item(object Index)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>A hierarchy.</summary>
    public class TreeDef
    {
        public string GetName()
        {
            throw new NotImplementedException();
        }

        public ObjClses GetAllClasses()
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>The object classes of a hierarchy.</summary>
    public class ObjClses
    {
        public ObjCls Item(object Index)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>An object class of a hierarchy.</summary>
    public class ObjCls
    {
        public string GetName()
        {
            throw new NotImplementedException();
        }

        public KeyDef GetForeignKeyDef()
        {
            throw new NotImplementedException();
        }
    }
}
