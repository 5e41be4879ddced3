using System;
using System.Xml.XPath;
using System.Xml.Xsl;

using Torvirio.Lanmelix.Base;

namespace Torvirio.Lanmelix.Statistics
{
  /// <summary>
  /// Exposed to report stylesheets as an XSLT extension object, so its public methods can be called
  /// from XPath.
  /// </summary>
  public class OperationsOnReports
  {
    private ClassInfoCollection m_ci;

    // Initialize a new instance of the OperationsOnReports class.
    public OperationsOnReports(ClassInfoCollection ci)
    {
      m_ci = ci;
    }

    // Returns the description field name of the given class, or an empty string if the class is unknown.
    public string GetDescriptionField(string className)
    {
      // The collection must not be null here; the generator only registers this object when a
      // collection is given.
      if (m_ci.Contains(className))
        return m_ci[className].DescriptionFieldName;
      else
      {
        return "";
      }
    }
  }
}
