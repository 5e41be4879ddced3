// Stand-in for the MSXML2 type library (Microsoft XML 3.0/4.0): DOM documents and nodes, XSLT
// template and processor, and the schema cache, done for real over System.Xml. Each DOM node is
// one wrapper (DOMNode) around a System.Xml node; a node keeps its wrapper, so Is compares nodes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Xsl;

namespace MSXML2
{
    /// <summary>A DOM node of this stand-in: the System.Xml node it wraps.</summary>
    public class DOMNode : IXMLDOMNode
    {
        private static readonly ConditionalWeakTable<XmlNode, DOMNode> s_Wrappers = new ConditionalWeakTable<XmlNode, DOMNode>();

        internal XmlNode m_Node;

        internal DOMNode(XmlNode node)
        {
            Bind(node);
        }

        /// <summary>Makes this wrapper stand for node from now on.</summary>
        internal void Bind(XmlNode node)
        {
            m_Node = node;
            s_Wrappers.Remove(node);
            s_Wrappers.Add(node, this);
        }

        internal static DOMNode Wrap(XmlNode node)
        {
            if (node == null)
                return null;
            DOMNode wrapper;
            if (s_Wrappers.TryGetValue(node, out wrapper))
                return wrapper;
            if (node is XmlElement)
                return new DOMElement(node);
            if (node is XmlProcessingInstruction || node is XmlDeclaration)
                return new DOMProcessingInstruction(node);
            if (node is XmlDocument)
                return new DOMDocument30Class((XmlDocument)node);
            return new DOMNode(node);
        }

        internal static XmlNode Unwrap(object node)
        {
            return node == null ? null : ((DOMNode)node).m_Node;
        }

        internal XmlDocument Document
        {
            get { return m_Node as XmlDocument ?? m_Node.OwnerDocument; }
        }

        public string text
        {
            get { return m_Node.InnerText; }
            set { m_Node.InnerText = value; }
        }

        public string xml
        {
            get { return m_Node.OuterXml; }
        }

        public IXMLDOMNode parentNode
        {
            get { return Wrap(m_Node.ParentNode); }
        }

        public IXMLDOMNode firstChild
        {
            get { return Wrap(m_Node.FirstChild); }
        }

        public IXMLDOMNode appendChild(IXMLDOMNode newChild)
        {
            m_Node.AppendChild(Adopt(newChild));
            return newChild;
        }

        public IXMLDOMNode removeChild(IXMLDOMNode childNode)
        {
            m_Node.RemoveChild(Unwrap(childNode));
            return childNode;
        }

        public IXMLDOMNode replaceChild(IXMLDOMNode newChild, IXMLDOMNode oldChild)
        {
            m_Node.ReplaceChild(Adopt(newChild), Unwrap(oldChild));
            return oldChild;
        }

        public IXMLDOMNode cloneNode(bool deep)
        {
            return Wrap(m_Node.CloneNode(deep));
        }

        /// <summary>
        /// Queries here always run as XPath 1.0 through System.Xml, whereas MSXML 3.0 documents
        /// default to the XSLPattern selection language until SelectionLanguage is set to XPath.
        /// </summary>
        public IXMLDOMNode selectSingleNode(string queryString)
        {
            return Wrap(m_Node.SelectSingleNode(queryString, Namespaces()));
        }

        public IXMLDOMNodeList selectNodes(string queryString)
        {
            return new DOMNodeList(m_Node.SelectNodes(queryString, Namespaces()));
        }

        /// <summary>
        /// A node of another document moves into this one, as MSXML moves it: its wrapper then
        /// stands for the moved node.
        /// </summary>
        private XmlNode Adopt(IXMLDOMNode child)
        {
            DOMNode wrapper = (DOMNode)child;
            XmlNode node = wrapper.m_Node;
            if (node.OwnerDocument != Document)
            {
                node.ParentNode?.RemoveChild(node);
                wrapper.Bind(Document.ImportNode(node, true));
            }
            return wrapper.m_Node;
        }

        /// <summary>
        /// The prefixes an XPath query may use: every prefix declared or used in the document and
        /// in the tree this node hangs in (when that is not yet part of the document).
        /// </summary>
        private XmlNamespaceManager Namespaces()
        {
            // Any prefix declared or used in the document resolves here with no setup, whereas
            // MSXML resolves XPath prefixes only from the SelectionNamespaces property and reports
            // an undeclared prefix otherwise.
            XmlNamespaceManager nsm = new XmlNamespaceManager(Document.NameTable);
            XmlNode top = m_Node is XmlAttribute ? ((XmlAttribute)m_Node).OwnerElement : m_Node;
            while (top != null && top.ParentNode != null)
                top = top.ParentNode;
            if (top != null && top != Document)
                AddPrefixes(nsm, top);
            AddPrefixes(nsm, Document);
            return nsm;
        }

        private static void AddPrefixes(XmlNamespaceManager nsm, XmlNode node)
        {
            if (node is XmlElement)
            {
                AddPrefix(nsm, node.Prefix, node.NamespaceURI);
                foreach (XmlAttribute a in node.Attributes)
                {
                    if (a.Prefix == "xmlns")
                        AddPrefix(nsm, a.LocalName, a.Value);
                    else
                        AddPrefix(nsm, a.Prefix, a.NamespaceURI);
                }
            }
            foreach (XmlNode child in node.ChildNodes)
                AddPrefixes(nsm, child);
        }

        private static void AddPrefix(XmlNamespaceManager nsm, string prefix, string uri)
        {
            if (prefix.Length > 0 && prefix != "xml" && prefix != "xmlns" && nsm.LookupNamespace(prefix) == null)
                nsm.AddNamespace(prefix, uri);
        }

        /// <summary>Opens a file (its path may be relative) or a URL for reading.</summary>
        internal static XmlReader OpenReader(string source, XmlReaderSettings settings)
        {
            if (File.Exists(source))
            {
                settings.CloseInput = true;
                return XmlReader.Create(File.OpenRead(source), settings, Path.GetFullPath(source));
            }
            return XmlReader.Create(source, settings);
        }
    }

    internal class DOMElement : DOMNode, IXMLDOMElement
    {
        internal DOMElement(XmlNode node) : base(node)
        {
        }

        public object getAttribute(string name)
        {
            XmlAttribute a = ((XmlElement)m_Node).GetAttributeNode(name);
            return a == null ? (object)DBNull.Value : a.Value;
        }

        public void setAttribute(string name, object value)
        {
            ((XmlElement)m_Node).SetAttribute(name, Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
        }
    }

    internal class DOMProcessingInstruction : DOMNode, IXMLDOMProcessingInstruction
    {
        internal DOMProcessingInstruction(XmlNode node) : base(node)
        {
        }
    }

    /// <summary>The nodes a query found, as they were when it ran.</summary>
    internal class DOMNodeList : IXMLDOMNodeList
    {
        private readonly List<XmlNode> m_Nodes = new List<XmlNode>();
        private int m_Next;

        internal DOMNodeList(XmlNodeList nodes)
        {
            foreach (XmlNode n in nodes)
                m_Nodes.Add(n);
        }

        public int length
        {
            get { return m_Nodes.Count; }
        }

        public IXMLDOMNode nextNode()
        {
            return m_Next < m_Nodes.Count ? DOMNode.Wrap(m_Nodes[m_Next++]) : null;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (XmlNode n in m_Nodes)
                yield return DOMNode.Wrap(n);
        }
    }

    /// <summary>
    /// The document of DOMDocument30, DOMDocument and FreeThreadedDOMDocument alike (threading
    /// makes no difference here). Whitespace-only text is dropped on load, as MSXML does.
    /// </summary>
    public class DOMDocument30Class : DOMNode, DOMDocument30, DOMDocument, FreeThreadedDOMDocument
    {
        public DOMDocument30Class() : this(new XmlDocument())
        {
        }

        internal DOMDocument30Class(XmlDocument doc) : base(doc)
        {
        }

        public IXMLDOMElement documentElement
        {
            get { return (IXMLDOMElement)Wrap(Document.DocumentElement); }
        }

        public IXMLDOMElement createElement(string tagName)
        {
            return (IXMLDOMElement)Wrap(Document.CreateElement(tagName));
        }

        /// <summary>The target "xml" makes the XML declaration, its data giving version, encoding and standalone.</summary>
        public IXMLDOMProcessingInstruction createProcessingInstruction(string target, string data)
        {
            if (target != "xml")
                return (IXMLDOMProcessingInstruction)Wrap(Document.CreateProcessingInstruction(target, data));
            XmlDocument parse = new XmlDocument();
            parse.LoadXml("<x " + data + "/>");
            XmlElement attrs = parse.DocumentElement;
            return (IXMLDOMProcessingInstruction)Wrap(Document.CreateXmlDeclaration(
                attrs.GetAttribute("version"),
                attrs.HasAttribute("encoding") ? attrs.GetAttribute("encoding") : null,
                attrs.HasAttribute("standalone") ? attrs.GetAttribute("standalone") : null));
        }

        /// <summary>
        /// xmlSource is always converted to a string and opened as a path or URL, whereas MSXML's
        /// load also accepts a stream or another DOM object.
        /// </summary>
        public bool load(object xmlSource)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                using (XmlReader reader = OpenReader(Convert.ToString(xmlSource), new XmlReaderSettings { DtdProcessing = DtdProcessing.Parse }))
                    doc.Load(reader);
            }
            catch (Exception ex) when (ex is XmlException || ex is IOException || ex is UnauthorizedAccessException || ex is UriFormatException || ex is System.Net.WebException)
            {
                Bind(new XmlDocument());
                return false;
            }
            Bind(doc);
            return true;
        }

        public bool loadXML(string bstrXML)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.LoadXml(bstrXML);
            }
            catch (XmlException)
            {
                Bind(new XmlDocument());
                return false;
            }
            Bind(doc);
            return true;
        }
    }

    public class XSLTemplateClass : XSLTemplate
    {
        public IXMLDOMNode stylesheet { get; set; }

        public IXSLProcessor createProcessor()
        {
            XslCompiledTransform xslt = new XslCompiledTransform();
            xslt.Load(DOMNode.Unwrap(stylesheet), XsltSettings.TrustedXslt, new XmlUrlResolver());
            return new XSLProcessor(xslt);
        }
    }

    internal class XSLProcessor : IXSLProcessor
    {
        private readonly XslCompiledTransform m_Xslt;
        private readonly XsltArgumentList m_Args = new XsltArgumentList();

        internal XSLProcessor(XslCompiledTransform xslt)
        {
            m_Xslt = xslt;
        }

        public object input { get; set; }

        /// <summary>
        /// output has no public setter in this stub, so the result is always a string, whereas
        /// MSXML also lets a stream or DOM object be assigned to output and writes the result
        /// there.
        /// </summary>
        public object output { get; private set; }

        public void addParameter(string baseName, object parameter, string namespaceURI = "")
        {
            namespaceURI = namespaceURI ?? "";
            m_Args.RemoveParam(baseName, namespaceURI);
            DOMNode node = parameter as DOMNode;
            m_Args.AddParam(baseName, namespaceURI, node == null ? parameter : node.m_Node.CreateNavigator());
        }

        public bool transform()
        {
            StringWriter result = new StringWriter(System.Globalization.CultureInfo.InvariantCulture);
            m_Xslt.Transform(DOMNode.Unwrap(input), m_Args, result);
            output = result.ToString();
            return true;
        }
    }

    public class XMLSchemaCache40Class : XMLSchemaCache40
    {
        private readonly XmlSchemaSet m_Schemas = new XmlSchemaSet();

        public void add(string namespaceURI, object var)
        {
            try
            {
                using (XmlReader reader = DOMNode.OpenReader(Convert.ToString(var), new XmlReaderSettings()))
                    m_Schemas.Add(namespaceURI ?? "", reader);
                m_Schemas.Compile();
            }
            catch (XmlException ex)
            {
                throw new XmlSchemaException(ex.Message, ex);
            }
        }
    }
}
