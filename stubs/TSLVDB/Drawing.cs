// Stand-in for the TSLVDB type library, the HyperDoc host's CAD drawing engine, which is not
// rebuilt: a plain drawing that keeps the SVG it is given. Its layers are the svg:g groups of the
// svg:svg root (title = layer name), its elements (spots) the svg:g groups in a layer; each element
// is numbered by the drawing and written back with the id "vdbN". An element's geometry is read
// from its svg:polygon, svg:polyline and svg:path (straight lines: M, L, Z) children. The drawing
// file (.TVD, .tvd) holds the markup ExportSVG writes: <Spots Units="meter"><svg:svg>…</svg:svg>
// </Spots>, its root named by Create. CreateObject's "TSLVDB.ADrawing" makes a DrawingClass.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;
using MSXML2;

namespace TSLVDB
{
    public interface IDrawing
    {
        void Create(string sName);
        /// <summary>The code of the drawing's units.</summary>
        short Units { get; set; }
        /// <summary>Loads the drawing from an svg:svg node; False when it isn't a valid drawing.</summary>
        bool LoadSVG(IXMLDOMNode svg);
        /// <summary>Appends the table of renumbered element ids (IdItem oldItem/newItem) to xeParent.</summary>
        object GetIdTable(IXMLDOMElement xeParent);
        /// <summary>Appends the drawing as SVG to xeParent.</summary>
        bool ExportSVG(IXMLDOMElement xeParent);
        string GetSVGErrorDescription();
        /// <summary>Saves the drawing to a drawing file.</summary>
        bool Save(string sFile);
        /// <summary>Loads the drawing from a drawing file.</summary>
        bool Load(string sFile);
        /// <summary>Checks the drawing for the problems the three masks select, fixes what it can,
        /// and puts a description of each problem into drwErrors.</summary>
        bool ValidateAndApply(int lMask1, int lMask2, int lMask3, IDrawing drwErrors);
        void RemoveElement(int lId);
        /// <summary>The element with that id, or null.</summary>
        Element FindElementById(int lId, int lFlags);
        /// <summary>Draws the part of the drawing within the world extents into the device box.</summary>
        void DrawView(IntPtr hDC, short x1, short y1, short x2, short y2, double dXMin, double dYMin, double dXMax, double dYMax);
    }

    [ComImport, Guid("4E9CBD4B-D4CA-4713-BDBB-AECC38253366"), CoClass(typeof(DrawingClass))]
    public interface Drawing : IDrawing
    {
    }

    [ProgId("TSLVDB.ADrawing")]
    public class DrawingClass : Drawing
    {
        internal const string SvgNamespace = "http://www.w3.org/2000/svg";
        internal const string VdbNamespace = "http://torvirio.example/DTD/vdb10.dtd";
        /// <summary>The names of the unit codes 1 to 8, as the Spots element's Units attribute gives them.</summary>
        private static readonly string[] UnitNames = { "", "inch", "foot", "yard", "mile", "mm", "cm", "meter", "km" };

        /// <summary>The problems ValidateAndApply finds, each a bit of the masks.</summary>
        public const int TooFewPoints = 1, DuplicatePoints = 2, SelfIntersectingPolygon = 4, ZeroAreaPolygon = 8;
        /// <summary>What was done about a problem: the action slot that was applied.</summary>
        public const int Reported = 1, Repaired = 2, Deleted = 3;

        private string m_Name = "Spots";
        private XmlDocument m_Svg;
        private readonly List<KeyValuePair<string, int>> m_IdTable = new List<KeyValuePair<string, int>>();
        private int m_LastId;
        private string m_Error = "";

        public short Units { get; set; }

        public void Create(string sName)
        {
            m_Name = sName;
            m_Svg = null;
            m_IdTable.Clear();
            m_LastId = 0;
        }

        public bool LoadSVG(IXMLDOMNode svg)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.LoadXml(svg.xml);
            }
            catch (XmlException ex)
            {
                return Fail(ex.Message);
            }
            return Read(doc, true);
        }

        public object GetIdTable(IXMLDOMElement xeParent)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement table = doc.CreateElement("IdTable");
            foreach (KeyValuePair<string, int> item in m_IdTable)
            {
                XmlElement xeItem = doc.CreateElement("IdItem");
                xeItem.SetAttribute("oldItem", item.Key);
                xeItem.SetAttribute("newItem", item.Value.ToString(CultureInfo.InvariantCulture));
                table.AppendChild(xeItem);
            }
            Append(xeParent, table);
            return m_Svg != null;
        }

        public bool ExportSVG(IXMLDOMElement xeParent)
        {
            Append(xeParent, Markup());
            return true;
        }

        public string GetSVGErrorDescription()
        {
            return m_Error;
        }

        public bool Save(string sFile)
        {
            try
            {
                Markup().OwnerDocument.Save(sFile);
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                return Fail(ex.Message);
            }
            return true;
        }

        public bool Load(string sFile)
        {
            XmlDocument file = new XmlDocument();
            try
            {
                file.Load(sFile);
            }
            catch (Exception ex) when (ex is XmlException || ex is IOException || ex is UnauthorizedAccessException)
            {
                return Fail(ex.Message);
            }
            XmlElement svg = file.DocumentElement.SelectSingleNode("svg:svg", Namespaces(file)) as XmlElement;
            if (svg == null)
                return Fail("The drawing file " + sFile + " holds no svg:svg element.");
            XmlDocument doc = new XmlDocument();
            doc.AppendChild(doc.ImportNode(svg, true));
            if (!Read(doc, false))
                return false;
            m_Name = file.DocumentElement.Name;
            Units = (short)Math.Max(0, Array.IndexOf(UnitNames, file.DocumentElement.GetAttribute("Units").ToLowerInvariant()));
            return true;
        }

        public bool ValidateAndApply(int lMask1, int lMask2, int lMask3, IDrawing drwErrors)
        {
            if (m_Svg == null)
                return Fail("No drawing is loaded.");
            int considered = lMask1 | lMask2 | lMask3;
            foreach (XmlElement group in Groups())
            {
                ElementClass element = new ElementClass(group);
                int problems = element.Problems() & considered;
                if (problems == 0)
                    continue;
                bool delete = (problems & lMask3) != 0;
                bool repair = !delete && (problems & lMask2 & DuplicatePoints) != 0;
                if (delete)
                    group.ParentNode.RemoveChild(group);
                else if (repair)
                    element.RemoveDuplicatePoints();
                for (int bit = 1; bit <= problems; bit <<= 1)
                {
                    if ((problems & bit) != 0)
                        ((DrawingClass)drwErrors).AddError(element.Id, bit, delete ? Deleted : repair && bit == DuplicatePoints ? Repaired : Reported);
                }
            }
            return true;
        }

        public void RemoveElement(int lId)
        {
            XmlElement group = Group(lId);
            if (group != null)
                group.ParentNode.RemoveChild(group);
        }

        public Element FindElementById(int lId, int lFlags)
        {
            XmlElement group = Group(lId);
            return group == null ? null : new ElementClass(group);
        }

        public void DrawView(IntPtr hDC, short x1, short y1, short x2, short y2, double dXMin, double dYMin, double dXMax, double dYMax)
        {
            using (Graphics g = Graphics.FromHdc(hDC))
            {
                foreach (XmlElement group in Groups())
                    new ElementClass(group).Paint(g, x1, y1, x2, y2, dXMin, dYMin, dXMax, dYMax);
            }
        }

        /// <summary>
        /// Takes doc (an svg:svg root) as the drawing. Its elements are numbered 1, 2, … in
        /// document order when renumber is set; otherwise they keep the numbers their ids give
        /// ("vdbN" or "N"), as in a drawing file.
        /// </summary>
        private bool Read(XmlDocument doc, bool renumber)
        {
            XmlElement root = doc.DocumentElement;
            if (root == null || root.LocalName != "svg" || root.NamespaceURI != SvgNamespace)
                return Fail("The drawing is not an svg:svg element.");
            List<KeyValuePair<string, int>> table = new List<KeyValuePair<string, int>>();
            int last = 0;
            foreach (XmlElement group in root.SelectNodes("svg:g/svg:g", Namespaces(doc)))
            {
                string oldId = group.GetAttribute("id");
                int id = last + 1;
                if (!renumber && !int.TryParse(oldId.StartsWith("vdb", StringComparison.Ordinal) ? oldId.Substring(3) : oldId, NumberStyles.Integer, CultureInfo.InvariantCulture, out id))
                    return Fail("The spot id '" + oldId + "' is not a number.");
                try
                {
                    new ElementClass(group).Rings();
                }
                catch (FormatException ex)
                {
                    return Fail("Spot '" + oldId + "': " + ex.Message);
                }
                group.SetAttribute("id", "vdb" + id.ToString(CultureInfo.InvariantCulture));
                table.Add(new KeyValuePair<string, int>(oldId, id));
                last = Math.Max(last, id);
            }
            m_Svg = doc;
            m_IdTable.Clear();
            m_IdTable.AddRange(table);
            m_LastId = last;
            m_Error = "";
            return true;
        }

        /// <summary>Adds an element that describes one problem: its source element, problem bit and solution.</summary>
        private void AddError(int source, int problem, int solution)
        {
            XmlDocument doc = Svg();
            XmlElement layer = (XmlElement)doc.DocumentElement.SelectSingleNode("svg:g[@title='Errors']", Namespaces(doc));
            if (layer == null)
            {
                layer = doc.CreateElement("svg", "g", SvgNamespace);
                layer.SetAttribute("title", "Errors");
                doc.DocumentElement.AppendChild(layer);
            }
            XmlElement group = doc.CreateElement("svg", "g", SvgNamespace);
            group.SetAttribute("id", "vdb" + (++m_LastId).ToString(CultureInfo.InvariantCulture));
            XmlElement desc = doc.CreateElement("svg", "desc", SvgNamespace);
            string[] keys = { "Source", "Problem", "Solution" };
            int[] values = { source, problem, solution };
            for (int i = 0; i < keys.Length; i++)
            {
                XmlElement data = doc.CreateElement("vdb", "intdata", VdbNamespace);
                data.SetAttribute("datakey", VdbNamespace, keys[i]);
                data.SetAttribute("datavalue", VdbNamespace, values[i].ToString(CultureInfo.InvariantCulture));
                desc.AppendChild(data);
            }
            group.AppendChild(desc);
            layer.AppendChild(group);
        }

        /// <summary>The drawing's SVG, an empty one for a drawing that holds none yet.</summary>
        private XmlDocument Svg()
        {
            if (m_Svg == null)
            {
                m_Svg = new XmlDocument();
                m_Svg.LoadXml("<svg:svg xmlns:svg='" + SvgNamespace + "' xmlns:vdb='" + VdbNamespace + "'/>");
            }
            return m_Svg;
        }

        /// <summary>The drawing's elements, the spot groups of every layer.</summary>
        private List<XmlElement> Groups()
        {
            List<XmlElement> groups = new List<XmlElement>();
            foreach (XmlElement group in Svg().DocumentElement.SelectNodes("svg:g/svg:g", Namespaces(Svg())))
                groups.Add(group);
            return groups;
        }

        private XmlElement Group(int id)
        {
            return (XmlElement)Svg().DocumentElement.SelectSingleNode("svg:g/svg:g[@id='vdb" + id.ToString(CultureInfo.InvariantCulture) + "']", Namespaces(Svg()));
        }

        /// <summary>The drawing as the Spots element (named by Create) of the exchange format.</summary>
        private XmlElement Markup()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement top = doc.CreateElement(m_Name);
            if (Units > 0 && Units < UnitNames.Length)
                top.SetAttribute("Units", UnitNames[Units]);
            top.AppendChild(doc.ImportNode(Svg().DocumentElement, true));
            doc.AppendChild(top);
            return top;
        }

        /// <summary>Appends node, built with System.Xml, to an element of an MSXML document.</summary>
        private static void Append(IXMLDOMElement xeParent, XmlNode node)
        {
            DOMDocument30Class doc = new DOMDocument30Class();
            doc.loadXML(node.OuterXml);
            xeParent.appendChild(doc.documentElement);
        }

        private static XmlNamespaceManager Namespaces(XmlDocument doc)
        {
            XmlNamespaceManager nsm = new XmlNamespaceManager(doc.NameTable);
            nsm.AddNamespace("svg", SvgNamespace);
            return nsm;
        }

        private bool Fail(string description)
        {
            m_Error = description;
            return false;
        }
    }
}
