// Part of the HyperDoc database stand-in: hands the HDocDatabase XML that the stand-in writes with
// System.Xml over into the MSXML documents its callers give it.
using System.Xml;
using MSXML2;

namespace DalriLio
{
    public static class XmlBridge
    {
        /// <summary>A copy of xe appended under xmlParent, in xmlParent's document.</summary>
        public static IXMLDOMElement AppendTo(IXMLDOMElement xmlParent, XmlElement xe)
        {
            IXMLDOMDocument2 xdCopy = new DOMDocument30Class();
            xdCopy.loadXML(xe.OuterXml);
            return (IXMLDOMElement)xmlParent.appendChild(xdCopy.documentElement);
        }

        /// <summary>A copy of xe made in xmlDoc, not appended anywhere.</summary>
        public static IXMLDOMElement MakeIn(IXMLDOMDocument2 xmlDoc, XmlElement xe)
        {
            IXMLDOMElement xeHolder = xmlDoc.createElement("Holder");
            IXMLDOMElement xeCopy = AppendTo(xeHolder, xe);
            xeHolder.removeChild(xeCopy);
            return xeCopy;
        }
    }
}
