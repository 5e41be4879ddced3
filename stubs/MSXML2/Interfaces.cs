// Stand-in for the MSXML2 type library (Microsoft XML 3.0/4.0): the interfaces the project's code
// and the host's interop declarations use, with the members the project calls. The coclass
// interfaces name their managed classes (Classes.cs), so VB's New DOMDocument30 etc. creates them.
using System.Collections;
using System.Runtime.InteropServices;

namespace MSXML2
{
    public interface IXMLDOMNode
    {
        string text { get; set; }
        string xml { get; }
        IXMLDOMNode parentNode { get; }
        IXMLDOMNode firstChild { get; }
        IXMLDOMNode appendChild(IXMLDOMNode newChild);
        IXMLDOMNode removeChild(IXMLDOMNode childNode);
        IXMLDOMNode replaceChild(IXMLDOMNode newChild, IXMLDOMNode oldChild);
        IXMLDOMNode cloneNode(bool deep);
        IXMLDOMNode selectSingleNode(string queryString);
        IXMLDOMNodeList selectNodes(string queryString);
    }

    public interface IXMLDOMElement : IXMLDOMNode
    {
        /// <summary>The value, or DBNull when the element has no such attribute.</summary>
        object getAttribute(string name);
        void setAttribute(string name, object value);
    }

    public interface IXMLDOMProcessingInstruction : IXMLDOMNode
    {
    }

    public interface IXMLDOMNodeList : IEnumerable
    {
        int length { get; }
        /// <summary>The next node of the list, or null past its end.</summary>
        IXMLDOMNode nextNode();
    }

    public interface IXMLDOMDocument : IXMLDOMNode
    {
        IXMLDOMElement documentElement { get; }
        IXMLDOMElement createElement(string tagName);
        IXMLDOMProcessingInstruction createProcessingInstruction(string target, string data);
        /// <summary>Loads a file or URL; False when it can't be read or parsed.</summary>
        bool load(object xmlSource);
        /// <summary>False when the text is not well-formed.</summary>
        bool loadXML(string bstrXML);
    }

    public interface IXMLDOMDocument2 : IXMLDOMDocument
    {
    }

    [ComImport, Guid("E77E3F9E-B60F-4029-9217-D379A8A95EA5"), CoClass(typeof(DOMDocument30Class))]
    public interface DOMDocument30 : IXMLDOMDocument2
    {
    }

    [ComImport, Guid("E77E3F9E-B60F-4029-9217-D379A8A95EA5"), CoClass(typeof(DOMDocument30Class))]
    public interface DOMDocument : IXMLDOMDocument2
    {
    }

    [ComImport, Guid("E77E3F9E-B60F-4029-9217-D379A8A95EA5"), CoClass(typeof(DOMDocument30Class))]
    public interface FreeThreadedDOMDocument : IXMLDOMDocument2
    {
    }

    public interface IXSLTemplate
    {
        /// <summary>The stylesheet document (or node) that createProcessor compiles.</summary>
        IXMLDOMNode stylesheet { get; set; }
        IXSLProcessor createProcessor();
    }

    [ComImport, Guid("8070C358-B418-48D9-87DE-D59808CDCC3E"), CoClass(typeof(XSLTemplateClass))]
    public interface XSLTemplate : IXSLTemplate
    {
    }

    public interface IXSLProcessor
    {
        /// <summary>The document (or node) to transform.</summary>
        object input { get; set; }
        /// <summary>After transform, the result as a string.</summary>
        object output { get; }
        void addParameter(string baseName, object parameter, string namespaceURI = "");
        bool transform();
    }

    public interface IXMLDOMSchemaCollection
    {
        /// <summary>Adds the schema file var for namespaceURI; throws XmlSchemaException when it doesn't load.</summary>
        void add(string namespaceURI, object var);
    }

    [ComImport, Guid("D7AEA3E3-882B-46B7-A05D-0D2BEBD78892"), CoClass(typeof(XMLSchemaCache40Class))]
    public interface XMLSchemaCache40 : IXMLDOMSchemaCollection
    {
    }

    /// <summary>SAX content handler; the host's interop names it as a parameter type only.</summary>
    public interface IVBSAXContentHandler
    {
    }
}
