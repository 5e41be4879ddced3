using System.IO;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl;

using Torvirio.Lanmelix.Base;

namespace Torvirio.Lanmelix.Statistics
{
  /// <summary>
  /// This class is in charge of providing an engine to process a given xsl file
  /// </summary>
  public sealed class StatisticsGenerator
  {
    private StatisticsGenerator()
    {
    }

    #region Public Functions

    public static IXPathNavigable GenerateStat(IXPathNavigable xmlDocument, string xslFile)
    {
      return GenerateStat(xmlDocument, xslFile, false, string.Empty, null);
    }

    public static IXPathNavigable GenerateStat(IXPathNavigable xmlDocument, string xslFile, 
      bool saveOutputXml, string outputXmlFile)
    {
      return GenerateStat(xmlDocument, xslFile, saveOutputXml, outputXmlFile, null);
    }

    /// <summary>
    /// Creates a new XML document by transforming the source document
    /// </summary>
    /// <param name="xmlDocument">The source xml document</param>
    /// <param name="xslFile">The transformation file</param>
    /// <returns>the newly created xml document</returns>
    public static IXPathNavigable GenerateStat(IXPathNavigable xmlDocument, string xslFile, 
      ClassInfoCollection classInfoCollection)
    {
      return GenerateStat(xmlDocument, xslFile, false, string.Empty, classInfoCollection);
    }

    public static IXPathNavigable GenerateStat(IXPathNavigable xmlDocument, string xslFile, 
      bool saveOutputXml, string outputXmlFile,
      ClassInfoCollection classInfoCollection)
    {
      XmlDocument outputXmlDocument = new XmlDocument();

      // Add the OperationsOnReports object to the XsltArgumentList.
      XsltArgumentList argList = new XsltArgumentList();
      OperationsOnReports operOnReports = new OperationsOnReports(classInfoCollection);

      // The cast requires the caller to pass an XmlNode such as an XmlDocument; other
      // IXPathNavigable types throw InvalidCastException.
      XmlNodeReader xmlReader = new XmlNodeReader((XmlNode)xmlDocument);
      // Copies the source into a read-only XPathDocument, which XslCompiledTransform queries
      // faster than a DOM.
      XPathDocument xpathDocument = new XPathDocument(xmlReader);

      StringBuilder sb = new StringBuilder();
      XmlWriter tw = XmlWriter.Create(sb);

      XslCompiledTransform xslTransformer = Misc.SafeLoadXsl(xslFile);

      // Stylesheets that call the extension namespace fail at run time when no collection is
      // supplied, since nothing is registered for it.
      if (classInfoCollection != null)
        argList.AddExtensionObject("http://torvirio.com/namespaces/xsl-lanmelix-supp-script", operOnReports);
      else
      {
        // Passing null tells Transform to run with no parameters or extension objects.
        argList = null;
      }

      // Transform the file and send the output to the writer.
      xslTransformer.Transform(xpathDocument, argList, tw);

      // The whole result is buffered as a string and reparsed, so it must be a well-formed XML
      // document with a single root.
      outputXmlDocument.LoadXml(sb.ToString());

      if (saveOutputXml)
      {
        // A relative file name resolves against the process's current directory.
        outputXmlDocument.Save(Path.GetFullPath(outputXmlFile));
      }

      return outputXmlDocument;
    }
    #endregion

  }

  /// <summary>
  /// This class is in charge of providing an engine to process LanmelixStatistics.xsl
  /// </summary>
  public sealed class StatisticsMaker
  {
    private StatisticsMaker()
    {
    }

    #region Public Functions

    /// <summary>
    /// Creates a new XML document holding the statistics
    /// </summary>
    /// <returns>the newly created xml document</returns>
    public static IXPathNavigable GenerateStatistics(IXPathNavigable xmlInputDocument)
    {
      // A file name: Misc.SafeLoadXsl looks the stylesheet up beside the base library.
      string xslFile = @"LanmelixStatistics.xsl";
      return StatisticsGenerator.GenerateStat(xmlInputDocument, xslFile);
    }

    #endregion

  }

  /// <summary>
  /// This class is in charge of providing an engine to process LanmelixReports.xsl
  /// </summary>
  public sealed class ReportsMaker
  {
    private ReportsMaker()
    {
    }

    #region Public Functions

    /// <summary>
    /// Creates a new XML document holding the reports
    /// </summary>
    /// <returns>the newly created xml document</returns>
    public static IXPathNavigable GenerateReports(XmlElement xmlInputElement, 
      ClassInfoCollection ci)
    {
      string xslFile = @"LanmelixReports.xsl";

      // A null element gives a null result instead of an exception.
      if (xmlInputElement == null)
        return null;

      // The whole owning document is transformed, not just this element.
      return StatisticsGenerator.GenerateStat(xmlInputElement.OwnerDocument, xslFile, ci);
    }

    #endregion

  }
}
