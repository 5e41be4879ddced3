// Stand-in for the TSLSuperEdit composite document (see AppHandle.cs): the drawing files of one
// document, stacked from bottom to top. CopyToFile writes it as a composite file (.TCD), plain XML:
// <CompositeDoc Name="DocName"><Element Name="…" File="full path" Connection="0" Flags="2"/>…
// </CompositeDoc>, one Element per file from bottom to top.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;

namespace TSLSuperEdit
{
    public class CompositeDoc
    {
        private readonly List<DocElement> m_Elements = new List<DocElement>();

        internal CompositeDoc(string name)
        {
            DocName = name;
        }

        public string DocName { get; set; }

        /// <summary>The element of that file, or null.</summary>
        public DocElement FindElement(string path)
        {
            return m_Elements.Find(e => e.File == Path.GetFullPath(path));
        }

        /// <summary>Adds a file on top, linked (connection 0) or embedded (1); null when there is no such file.</summary>
        public DocElement CRMAddFileEx(string path, string name, int connection, int flags)
        {
            if (!System.IO.File.Exists(path))
                return null;
            DocElement element = new DocElement(this, Path.GetFullPath(path), name, connection, flags);
            m_Elements.Add(element);
            return element;
        }

        /// <summary>Writes the composite file; 0 when written, 1 when it can't be.</summary>
        public short CopyToFile(string path)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement top = doc.CreateElement("CompositeDoc");
            top.SetAttribute("Name", DocName);
            foreach (DocElement e in m_Elements)
            {
                XmlElement xe = doc.CreateElement("Element");
                xe.SetAttribute("Name", e.ElementName);
                xe.SetAttribute("File", e.File);
                xe.SetAttribute("Connection", e.Connection.ToString(CultureInfo.InvariantCulture));
                xe.SetAttribute("Flags", e.Flags.ToString(CultureInfo.InvariantCulture));
                top.AppendChild(xe);
            }
            doc.AppendChild(top);
            try
            {
                doc.Save(path);
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                return 1;
            }
            return 0;
        }

        /// <summary>The composite a composite file holds; null when it can't be read.</summary>
        internal static CompositeDoc Read(string path)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.Load(path);
            }
            catch (Exception ex) when (ex is XmlException || ex is IOException || ex is UnauthorizedAccessException)
            {
                return null;
            }
            CompositeDoc comp = new CompositeDoc(doc.DocumentElement.GetAttribute("Name"));
            foreach (XmlElement xe in doc.DocumentElement.SelectNodes("Element"))
                comp.m_Elements.Add(new DocElement(comp, xe.GetAttribute("File"), xe.GetAttribute("Name"),
                    int.Parse(xe.GetAttribute("Connection"), CultureInfo.InvariantCulture), int.Parse(xe.GetAttribute("Flags"), CultureInfo.InvariantCulture)));
            return comp;
        }

        /// <summary>Moves an element to the top (0), one up (1), one down (2) or to the bottom (3).</summary>
        internal void Move(DocElement element, int where)
        {
            int index = m_Elements.IndexOf(element);
            int to = where == 0 ? m_Elements.Count - 1 : where == 1 ? index + 1 : where == 2 ? index - 1 : 0;
            m_Elements.RemoveAt(index);
            m_Elements.Insert(Math.Max(0, Math.Min(m_Elements.Count, to)), element);
        }
    }

    /// <summary>One file of a composite document.</summary>
    public class DocElement
    {
        private readonly CompositeDoc m_Owner;

        internal DocElement(CompositeDoc owner, string file, string name, int connection, int flags)
        {
            m_Owner = owner;
            File = file;
            ElementName = name;
            Connection = connection;
            Flags = flags;
        }

        public string ElementName { get; set; }

        public string File { get; private set; }

        public int Connection { get; private set; }

        public int Flags { get; private set; }

        public void MoveElement(int where)
        {
            m_Owner.Move(this, where);
        }
    }
}
