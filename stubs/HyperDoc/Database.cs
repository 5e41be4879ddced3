// Stand-in for the HyperDoc document database itself (the host's server and its tables): one
// database kept in an XML data file that the HDoc INI file names ([Database Settings] DataFile,
// relative to the INI file's folder). The data file is held in memory, every answer of the
// stand-in's components (HDocBase, DalriLio, TSLDBTreeDef, TSLDocMan, XMLConnector) comes from it,
// and Save writes it back. Its format:
//   <HDocData Prefix="class-name prefix">
//     <Users><User Name=".." Password=".."/></Users>
//     <ObjectTypes><ObjectType TableName DisplayName [BaseType]>
//         <PrimaryKey><Field Name/></PrimaryKey> <FormFields><FormField Name/></FormFields>
//         <Attributes><Attribute Name DataType/></Attributes>
//         [<ObjectType TypeName TypeId>..</ObjectType>: the document types, in DOCUMENT]
//     </ObjectType></ObjectTypes>
//     <Hierarchies><Hierarchy Name>
//         <ObjectClass Name="ROOT" DisplayName LabelText RootLabel/>
//         <ObjectClass Name Parent><ForeignKey><Field Name/></ForeignKey></ObjectClass>
//     </Hierarchy></Hierarchies>
//     <Objects><DBObject Type><ObjectAttr Name Value/></DBObject></Objects>
//     <LogDocs><LogDoc ID DocType><DocAttr Name Value/>
//         <PhysDoc Name [File]><Spots Units><svg:svg/></Spots>[<Redlining>..</Redlining>]</PhysDoc>..</LogDocs>
//       (File: the attached file, relative to the data file's folder when it was copied into
//       its Documents folder)
//     <Links><ObjDocLinks><Link><LogDoc ID/><DBObject Type>..</DBObject></Link></ObjDocLinks>
//       <SpotObjLinks><Link><Spot LogDocID SpotID/><DBObject Type>..</DBObject></Link></SpotObjLinks></Links>
//   </HDocData>
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;
using TSLDBTreeDef;

namespace HyperDoc
{
    public class Database
    {
        private readonly string m_sFileName;
        private readonly XmlDocument m_xd = new XmlDocument();
        private readonly DBTreeDef m_TreeDef;

        public Database(string sFileName)
        {
            m_sFileName = sFileName;
            m_xd.Load(sFileName);
            m_TreeDef = new DBTreeDef(m_xd.DocumentElement, this);
        }

        /// <summary>The database whose data file the INI file names.</summary>
        public static Database OpenIni(string sIniFile)
        {
            sIniFile = LocalPath(sIniFile);
            string sDataFile = ReadIni(sIniFile, "Database Settings", "DataFile");
            if (string.IsNullOrEmpty(sDataFile))
                throw new InvalidDataException("The INI file '" + sIniFile + "' names no data file ([Database Settings] DataFile).");
            return new Database(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(sIniFile)), LocalPath(sDataFile)));
        }

        public string FileName
        {
            get { return m_sFileName; }
        }

        /// <summary>The data file's document, which holds the objects, documents and links.</summary>
        public XmlDocument Document
        {
            get { return m_xd; }
        }

        public DBTreeDef TreeDef
        {
            get { return m_TreeDef; }
        }

        /// <summary>The prefix of the database's class names.</summary>
        public string Prefix
        {
            get { return m_xd.DocumentElement.GetAttribute("Prefix"); }
        }

        /// <summary>The user's name as the data file holds it (case ignored), or null when it holds no such user with that password.</summary>
        public string FindUser(string sUserName, string sPassword)
        {
            foreach (XmlElement xe in m_xd.SelectNodes("/HDocData/Users/User"))
                if (string.Equals(xe.GetAttribute("Name"), sUserName, StringComparison.OrdinalIgnoreCase) && xe.GetAttribute("Password") == (sPassword ?? ""))
                    return xe.GetAttribute("Name");
            return null;
        }

        /// <summary>The objects of the type, in the data file's order.</summary>
        public List<DataObject> GetObjects(ObjType ot)
        {
            List<DataObject> objects = new List<DataObject>();
            foreach (XmlElement xe in m_xd.SelectNodes("/HDocData/Objects/DBObject"))
                if (ot != null && string.Equals(xe.GetAttribute("Type"), ot.GetName(), StringComparison.OrdinalIgnoreCase))
                    objects.Add(new DataObject(xe, ot));
            return objects;
        }

        /// <summary>The first object of the type whose fields of the key hold the values, in order; or null.</summary>
        public DataObject FindObject(ObjType ot, KeyDef kd, IList values)
        {
            return GetObjects(ot).Find(o => o.HasKeyValues(kd, values));
        }

        /// <summary>The object of the type whose key fields hold the values of the element's ObjectAttr (as a DBObject element holds them), or null.</summary>
        public DataObject FindObject(ObjType ot, XmlElement xeObj)
        {
            KeyDef kd = ot.GetKeyDef();
            return FindObject(ot, kd, new DataObject(xeObj, ot).GetKeyValues(kd));
        }

        /// <summary>A new object of the type, holding no values yet, added to the data file's objects.</summary>
        public DataObject AddObject(ObjType ot)
        {
            XmlElement xe = (XmlElement)GetSection("Objects").AppendChild(m_xd.CreateElement("DBObject"));
            xe.SetAttribute("Type", ot.GetName());
            return new DataObject(xe, ot);
        }

        /// <summary>The element of that path below HDocData (as "Links/ObjDocLinks"), added when the data file has none.</summary>
        public XmlElement GetSection(string sPath)
        {
            XmlElement xeSection = m_xd.DocumentElement;
            foreach (string sName in sPath.Split('/'))
                xeSection = xeSection[sName] ?? (XmlElement)xeSection.AppendChild(m_xd.CreateElement(sName));
            return xeSection;
        }

        /// <summary>The logical document of that ID, or null.</summary>
        public XmlElement FindDocument(string sDocId)
        {
            foreach (XmlElement xe in m_xd.SelectNodes("/HDocData/LogDocs/LogDoc"))
                if (xe.GetAttribute("ID") == sDocId)
                    return xe;
            return null;
        }

        /// <summary>Writes the database back into its data file.</summary>
        public void Save()
        {
            m_xd.Save(m_sFileName);
        }

        /// <summary>
        /// Whether the value meets the condition: equal 0, not equal 1, like 2 (% and _ as wild
        /// cards), not like 3, begins with 4, contains 5, is null 6, in 7 (a comma-separated list),
        /// equal as string 8, less 9, greater 10, less or equal 11, greater or equal 12. Text
        /// compares without regard to case, numeric fields as numbers. As in SQL, a null (missing
        /// or empty) value meets only "is null".
        /// </summary>
        public static bool Meets(string sValue, int iCondition, string sOperand, bool fNumeric)
        {
            if (string.IsNullOrEmpty(sValue))
                return iCondition == 6;
            sOperand = sOperand ?? "";
            switch (iCondition)
            {
                case 0: return Compare(sValue, sOperand, fNumeric) == 0;
                case 1: return Compare(sValue, sOperand, fNumeric) != 0;
                case 2: return IsLike(sValue, sOperand);
                case 3: return !IsLike(sValue, sOperand);
                case 4: return sValue.StartsWith(sOperand, StringComparison.OrdinalIgnoreCase);
                case 5: return sValue.IndexOf(sOperand, StringComparison.OrdinalIgnoreCase) >= 0;
                case 6: return false;
                case 7: return Array.Exists(sOperand.Split(','), s => Compare(sValue, s.Trim(), fNumeric) == 0);
                case 8: return string.Equals(sValue, sOperand, StringComparison.OrdinalIgnoreCase);
                case 9: return Compare(sValue, sOperand, fNumeric) < 0;
                case 10: return Compare(sValue, sOperand, fNumeric) > 0;
                case 11: return Compare(sValue, sOperand, fNumeric) <= 0;
                case 12: return Compare(sValue, sOperand, fNumeric) >= 0;
                default: throw new ArgumentOutOfRangeException("iCondition", iCondition, "Unknown search condition.");
            }
        }

        private static int Compare(string sValue, string sOperand, bool fNumeric)
        {
            double d1, d2;
            if (fNumeric && double.TryParse(sValue, NumberStyles.Float, CultureInfo.InvariantCulture, out d1)
                && double.TryParse(sOperand, NumberStyles.Float, CultureInfo.InvariantCulture, out d2))
                return d1.CompareTo(d2);
            return string.Compare(sValue, sOperand, StringComparison.OrdinalIgnoreCase);
        }

        private static bool IsLike(string sValue, string sPattern)
        {
            string sRegex = "^" + Regex.Escape(sPattern).Replace("%", ".*").Replace("_", ".") + "$";
            return Regex.IsMatch(sValue, sRegex, RegexOptions.IgnoreCase | RegexOptions.Singleline);
        }

        /// <summary>A Windows path as this system writes it.</summary>
        private static string LocalPath(string sPath)
        {
            return sPath.Replace('\\', Path.DirectorySeparatorChar);
        }

        /// <summary>The value of the key in the section of the INI file (names without regard to case), or null.</summary>
        private static string ReadIni(string sIniFile, string sSection, string sKey)
        {
            bool fInSection = false;
            foreach (string sRaw in File.ReadAllLines(sIniFile))
            {
                string sLine = sRaw.Trim();
                if (sLine.StartsWith("["))
                    fInSection = string.Equals(sLine.Trim('[', ']').Trim(), sSection, StringComparison.OrdinalIgnoreCase);
                else if (fInSection && sLine.Contains("="))
                {
                    string[] parts = sLine.Split(new[] { '=' }, 2);
                    if (string.Equals(parts[0].Trim(), sKey, StringComparison.OrdinalIgnoreCase))
                        return parts[1].Trim();
                }
            }
            return null;
        }
    }
}
