/*
 * Resolves the drawing files that PhysDoc elements in the passing XML refer to, and supplies a
 * blank background image when none can be found. InitConfig must run first: it reads the drawing
 * search directory and the template GIF/TAF pair from the Drawings config element, and it fails if
 * either template file is missing. ProcessRaw then validates the input and hands the
 * exchange-format element to FixDrwFileName. FixDrwFileName searches a fixed list of directories
 * via FindInDirs and rewrites the AttachFrom and Name attributes in place. When a drawing is
 * missing but SVG polygons exist, TryUseEmptyBackground copies the templates next to the drawing
 * and writes an insertion point, units and scale into the copied TAF, so the blank image covers
 * the polygons' extent.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Xml.XPath;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Torvirio.Lanmelix;
using Torvirio.Lanmelix.Base;

namespace Torvirio.Lanmelix {
  public class MiscNode : ProcessingNode {

    #region "Nested declarations"
    /// <summary>
    /// The member names, turned into strings with ToString, are the message IDs passed to
    /// Logger.Write, so renaming a member changes the logged ID.
    /// </summary>
    private enum MessageId: int {
      PhysicalDocumentRemoved
      , PhysicalDocumentSubstituted
      , WriteToTafFailed
      , PhysicalDocumentEmpty
      , EmptyGifNotExists
      , EmptyTafNotExists
    }
    #endregion


    #region "Fields"
    /// <summary>
    /// Last directory searched for drawings; a missing DrwPath attribute leaves it empty, and
    /// FindInDirs then skips it.
    /// </summary>
    private string m_sDrwPath;

    /// <summary>
    /// Template blank image path, built in InitConfig as EmptyFileName plus .GIF;
    /// TryUseEmptyBackground copies it beside each missing drawing.
    /// </summary>
    private string m_sEmptyGIF;

    private string m_sEmptyTAF;
    #endregion


    #region "Constructors"
    /// <summary>
    /// All three paths stay empty until InitConfig fills them, so the templates are usable only
    /// after configuration.
    /// </summary>
    public MiscNode() : base() {
      this.m_sDrwPath = "";
      this.m_sEmptyGIF = "";
      this.m_sEmptyTAF = "";
    }
    #endregion




    #region "Service methods"
    public override void InitConfig(XmlElement xmlConfig) {
      base.InitConfig(xmlConfig);

      this.InputClassInfos().FixClassInfo();
      this.OutputClassInfos().FixClassInfo();

      string sErrorDescription;

      // The relative XPath matches only a direct Drawings child of the config element.
      XmlElement xmlDrawings = (XmlElement)xmlConfig.SelectSingleNode("Drawings");
      if(xmlDrawings == null) {
        throw new LanmelixException("'Drawings' element not specified in Config.");
      }
      m_sDrwPath = xmlDrawings.GetAttribute("DrwPath");

      string sEmptyFileName = xmlDrawings.GetAttribute("EmptyFileName");
      // GetAttribute returns an empty string for an absent attribute, so a missing EmptyFileName
      // and an empty one both fail here.
      if(String.Compare(sEmptyFileName, "", false)==0) {
        throw new LanmelixException("'EmptyFileName' attribute for 'Drawings' element not specified in Config.");
      }

      // For EmptyFileName 'Tpl\blank' the templates are 'Tpl\blank.GIF' and 'Tpl\blank.TAF'; a
      // relative value is checked against the process's current directory.
      this.m_sEmptyGIF = sEmptyFileName + ".GIF";
      this.m_sEmptyTAF = sEmptyFileName + ".TAF";

      if(!File.Exists(this.m_sEmptyGIF)) {
        sErrorDescription = String.Format(CultureInfo.CurrentCulture, "Error:  empty background file '{0}' does not exist", this.m_sEmptyGIF);
        throw new LanmelixException(sErrorDescription);
      }
      if(!File.Exists(this.m_sEmptyTAF)) {
        sErrorDescription = String.Format(CultureInfo.CurrentCulture, "Error:  parameter file '{0}' for empty background file does not exist", this.m_sEmptyTAF);
        throw new LanmelixException(sErrorDescription);
      }
    }


    /// <summary>
    /// The input is changed in place and returned as the output; only the exchange-format child is
    /// passed on, but the XPath queries beneath it reach the whole owner document.
    /// </summary>
    protected override XmlElement ProcessRaw(XmlElement xmlInput) {
      ValidateInputXml(xmlInput);
      FixDrwFileName((XmlElement)xmlInput.SelectSingleNode("TorvirioDataExchangeFormat"));
      return xmlInput;
    }


    /// <summary>
    /// Tries the directories in array order and returns the first non-empty directory plus file
    /// name that exists, or an empty string; resetting after each miss keeps a non-existing path
    /// from being returned.
    /// </summary>
    private static string FindInDirs(string shortFileName, string[] directories) {
      string sFullFileName = "";

      foreach(string sDirectory in directories) {
        if(!String.IsNullOrEmpty(sDirectory)) {
          string sPath = System.IO.Path.Combine(sDirectory, shortFileName);
          sFullFileName = sPath;
          if(System.IO.File.Exists(sPath)) {
            break;
          }
          sFullFileName = "";
        }
      }

      return sFullFileName;
    }


    private void FixDrwFileName(XmlElement xe) {
      string sNoExtensionFileName;  // initial file name w/o extension
      string[] aPossible;     // an array of the file extentions to be checked
      string[] aDirs;

      string sCandidateFileName = "";

      string sInputFileDir = "";

      // Starts as a fresh instance so its CurrentDirectory still goes into the search list when
      // there is no context element.
      CommandLineArgumentsInContextReplyData commandLineArgs = new CommandLineArgumentsInContextReplyData();

      XmlDocument doc = xe.OwnerDocument;
      XmlNamespaceManager nsmgrPolygons = new XmlNamespaceManager(doc.NameTable);
      nsmgrPolygons.AddNamespace("svg", "http://www.w3.org/2000/svg");

      if(this.ContextElement!=null) {
        commandLineArgs = Misc.GetCommandLineArgumentsInContext(this.ContextElement.OwnerDocument);
        // The Input argument's directory becomes a search location; a relative value is resolved
        // against the command line's current directory, not the process's.
        if(commandLineArgs.Result.Contains("Input")) {
          sInputFileDir = Conversions.ToString(commandLineArgs.Result["Input"]);
          if(Path.IsPathRooted(sInputFileDir)) {
            sInputFileDir = Path.GetDirectoryName(Path.GetFullPath(sInputFileDir));
          }
          else {
            sInputFileDir = Path.GetDirectoryName(Path.GetFullPath(Path.Combine(commandLineArgs.CurrentDirectory, sInputFileDir)));
          }
        }
      }

      // The leading // selects PhysDoc elements anywhere in the owner document, not only under xe;
      // an element with an empty AttachFrom is left untouched.
      foreach(XmlElement xePhysDoc in xe.SelectNodes("//PhysDoc")) {
        string sName = xePhysDoc.GetAttribute("AttachFrom");
        if(String.Compare(sName, "", false)!=0) {  // should be filled
          FileInfo fi = new FileInfo(sName);
          // Search order is the referenced file's own directory, the input file's directory, the
          // command-line current directory, then DrwPath; FindInDirs skips empty entries.
          aDirs = new string[] { fi.DirectoryName, sInputFileDir, commandLineArgs.CurrentDirectory,
          m_sDrwPath };
          // Only the file extensions for the associated file format
          // will be checked.
          if(Strings.StrComp(fi.Extension, ".dwg", Microsoft.VisualBasic.CompareMethod.Text)==0) {
            // A .dwg reference, matched case-insensitively, is replaced by a raster with the same
            // base name, trying cal, tif and gif in that order; any other reference is looked up
            // only with its own extension.
            aPossible = new string[] {"cal", "tif", "gif" };
          }
          else {
            aPossible = new string[] { fi.Extension.Substring(1, fi.Extension.Length - 1) };
          }          // Set sNoExtensionFileName
          // Keeps the trailing dot so a suffix can be appended: 'plan.dwg' has Name length 8 and
          // Extension length 4, so 3 characters are cut, giving 'plan.' and the candidates
          // 'plan.cal', 'plan.tif' and 'plan.gif'.
          sNoExtensionFileName = fi.Name.Substring(0, fi.Name.Length - (fi.Extension.Length - 1));
          // Iterate through the file extentions queued to be checked
          foreach(string sSuffix in aPossible) {
            // Determine if the file exists
            sCandidateFileName = FindInDirs(sNoExtensionFileName + sSuffix, aDirs);
            if(String.Compare(sCandidateFileName, "", false)!=0) {
              break;
            }
          }
          // A candidate exists when FindInDirs finds it, so the missing-file handling below then
          // does nothing; a .dwg that itself exists but has no matching raster keeps its original
          // AttachFrom.
          if(String.Compare(sCandidateFileName, "", false)!=0) {
            xePhysDoc.SetAttribute("AttachFrom", sCandidateFileName);
            xePhysDoc.SetAttribute("Name", (new FileInfo(sCandidateFileName)).Name);
            sName = sCandidateFileName;
          }

          if(!File.Exists(sName)) {
            // Polygons are counted across the whole document; with none there is nothing to size a
            // background by, so the PhysDoc element is dropped.
            XmlNodeList xnl = xe.SelectNodes("//svg:polygon", nsmgrPolygons);
            if(xnl.Count == 0) {
              xePhysDoc.ParentNode.RemoveChild(xePhysDoc);
              string sMessage = String.Format(CultureInfo.CurrentCulture, "Warning: drawing file (for vector file '{0}') not found - physical doc. element removed from XML", sName);
              Logger.Write(this.NodeName, ILogWriter.MessageType.WarningMessage, MiscNode.MessageId.PhysicalDocumentRemoved.ToString(), sMessage);
            }
            else if(TryUseEmptyBackground(xePhysDoc, ref sCandidateFileName)) {
              // On success the out value is the copied blank image's path; the Name attribute
              // keeps the missing drawing's name.
              xePhysDoc.SetAttribute("AttachFrom", sCandidateFileName);
              string sMessage = String.Format(CultureInfo.CurrentCulture, "Warning: drawing file (for vector file '{0}') not found - empty background '{1}' is used instead", sName, sCandidateFileName);
              Logger.Write(this.NodeName, ILogWriter.MessageType.WarningMessage, MiscNode.MessageId.PhysicalDocumentSubstituted.ToString(), sMessage);
            }
            else if(String.Compare(sCandidateFileName, "", false)==0) {
              // TryUseEmptyBackground returns an empty path only when the PhysDoc Name attribute
              // is empty.
              xePhysDoc.ParentNode.RemoveChild(xePhysDoc);
              string sMessage = String.Format(CultureInfo.CurrentCulture, "Warning: drawing file (for vector file '{0}') has empty PhysDoc 'name' attribute - physical doc. element removed from XML", sName);
              Logger.Write(this.NodeName, ILogWriter.MessageType.WarningMessage, MiscNode.MessageId.PhysicalDocumentEmpty.ToString(), sMessage);
            }
            else {
              // Here the path is either the copied image, after an IOException, or the copied TAF,
              // after a failed key write; the element is kept with its unresolved AttachFrom.
              string sMessage = String.Format(CultureInfo.CurrentCulture, "Warning: writing to file '{0}' failed", sCandidateFileName);
              Logger.Write(this.NodeName, ILogWriter.MessageType.WarningMessage, MiscNode.MessageId.WriteToTafFailed.ToString(), sMessage);
            }
          }
        }
      }
    }


    /// <summary>
    /// Copies the templates beside the drawing as &lt;base&gt;_Empty with their extensions, fits a
    /// square around all SVG polygon points, and writes its corner, the destination units code and
    /// one uniform scale into the copied TAF. Returns true with the copied image path; otherwise it
    /// returns false with an empty path for an empty Name, the image path after an IOException, or
    /// the TAF path after a failed write.
    /// </summary>
    private bool TryUseEmptyBackground(XmlElement xe, ref string sBckFileName) {
      const string sSECTION = "RasterDrawingParams";
      string sDrawingName;
      string sCopyPath;

      string sResult;
      double maxX = 0;
      double maxY = 0;
      double minX = 0;
      double minY = 0;

      string[] aPoint;
      string[] aXY;

      sBckFileName = "";

      bool fFirstPoint = true;

      XmlDocument doc = xe.OwnerDocument;
      XmlNamespaceManager nsmgrPolygons = new XmlNamespaceManager(doc.NameTable);
      nsmgrPolygons.AddNamespace("svg", "http://www.w3.org/2000/svg");

      // Units come from the first Spots element's Units attribute anywhere in the document and are
      // kept as the numeric code later written to the TAF.
      string sUnits = xe.SelectSingleNode("//Spots/@Units").InnerText;
      int iDST_Units = (int)Misc.GetUnitsCode(sUnits);
      sUnits = iDST_Units.ToString(CultureInfo.CurrentCulture);

      sDrawingName = xe.GetAttribute("Name");
      if(String.Compare(sDrawingName, "", false)==0) {
        return false;
      }
      FileInfo fi = new FileInfo(sDrawingName);

      string sShortName = fi.Name;
      string sFileDirectory = fi.DirectoryName;

      if(String.Compare(fi.Extension, "", false)!=0) {
        // Everything from the first dot on is cut, so 'site.v2.dwg' becomes 'site' and then
        // 'site_Empty'.
        sShortName = sShortName.Substring(0, sShortName.IndexOf(".", StringComparison.CurrentCulture));
      }
      sShortName += "_Empty";

      fi = new FileInfo(m_sEmptyGIF);

      if(String.Compare(fi.Extension, "", false)!=0) {
        sCopyPath = sShortName + fi.Extension;
      }
      else {
        sCopyPath = sShortName;
      }

      // The directory comes from FileInfo, so a relative Name is resolved against the process's
      // current directory.
      sBckFileName = Path.Combine(sFileDirectory, sCopyPath);

      foreach(XmlElement xePolygon in xe.SelectNodes("//svg:polygon", nsmgrPolygons)) {
        string sPoints = xePolygon.GetAttribute("points");
        aPoint = Strings.Split(sPoints, " ", -1, CompareMethod.Binary);
        // The loop stops at UBound minus one, so the last space-separated token of each points
        // string is not read; each token it reads is split at the comma into x and y.
        for(int i = 0; i <= Information.UBound(aPoint, 1) - 1; i++) {
          aXY = Strings.Split(aPoint[i], ",", -1, CompareMethod.Binary);
          string sx = aXY[0];
          string sy = aXY[1];
          double xx = Misc.ParseEngDouble(sx);
          double yy = Misc.ParseEngDouble(sy);
          // The first point seeds both the minimum and the maximum (maxX, maxY) values. If there are
          // no points, all bounds stay 0.
          if(fFirstPoint) {
            minX = xx;
            minY = yy;
            maxX = xx;
            maxY = yy;
            fFirstPoint = false;
          }
          else {
            if(xx < minX) {
              minX = xx;
            }
            if(xx > maxX) {
              maxX = xx;
            }
            if(yy < minY) {
              minY = yy;
            }
            if(yy > maxY) {
              maxY = yy;
            }
          }
        }
      }

      double yRange = maxY - minY;
      double xRange = maxX - minX;

      // The bounding box is widened to a square: for x 10..50 and y 20..40, the half-side is 20,
      // the centre is (30,30) and the corner is (10,10).
      double commonSide = 0.5 * Math.Max(yRange, xRange);
      double centerX = 0.5 * (maxX + minX);
      double centerY = 0.5 * (maxY + minY);
      double cornerX = centerX - commonSide;
      double cornerY = centerY - commonSide;

      string sInsertionX = cornerX.ToString(CultureInfo.InvariantCulture);
      string sInsertionY = cornerY.ToString(CultureInfo.InvariantCulture);

      sResult = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "Units", "1");
      int outUnits = (int)Misc.GetUnitsCode(sResult);


      // The coefficient for the TAF's own units cancels out: x reduces to xRange divided by
      // (XScale*Width/XResolution times the coefficient for the destination units).
      double inputInInch = Misc.GetInchToUnitCoefficient(outUnits);

      sResult = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "Length", "300");
      string sWidth = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "Width", "300");
      // Length and Width must be integers in the current culture, since int.Parse throws
      // otherwise.
      int length = int.Parse(sResult, CultureInfo.CurrentCulture);
      int width = int.Parse(sWidth, CultureInfo.CurrentCulture);

      string sXResolution = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "XResolution", "300.0");
      string sYResolution = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "YResolution", "300.0");
      double xRes = Misc.ParseEngDouble(sXResolution);
      double yRes = Misc.ParseEngDouble(sYResolution);

      string sScaleX = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "XScale", "1.0");
      string sScaleY = Misc.GetProfileString(this.m_sEmptyTAF, sSECTION, "YScale", "1.0");
      double gifXScale = Misc.ParseEngDouble(sScaleX);
      double gifYScale = Misc.ParseEngDouble(sScaleY);

      // The image extent comes from pixels and resolution; the defaults give 1.0*300/300.0 = 1
      // before the units coefficient is applied.
      double realWidth = (gifXScale * width) / xRes * inputInInch;
      double realLength = (gifYScale * length) / yRes * inputInInch;

      inputInInch = inputInInch / Misc.GetInchToUnitCoefficient(iDST_Units);
      // With the defaults and a destination coefficient of 1, xRange 40 and yRange 20 give x 40
      // and y 20.
      double x = (xRange / realWidth * inputInInch);
      double y = (yRange / realLength * inputInInch);

      // Both axes take the larger scale, so the image keeps its aspect ratio and still spans both
      // ranges; in the example both become 40.
      x = Math.Max(x, y);

      y = x;

      string sScaleXRes = x.ToString(CultureInfo.InvariantCulture);
      string sScaleYRes = y.ToString(CultureInfo.InvariantCulture);

      try {
        // Existing copies are overwritten and read-only is cleared so the TAF can be rewritten
        // below; an IOException returns false with sBckFileName still holding the image path.
        File.Copy(this.m_sEmptyGIF, sBckFileName, true);
        File.SetAttributes(sBckFileName, File.GetAttributes(sBckFileName) & ~(FileAttributes.ReadOnly));

        fi = new FileInfo(m_sEmptyTAF);
        if(String.Compare(fi.Extension, "", false)!=0) {
          sCopyPath = sShortName + fi.Extension;
        }
        sCopyPath = Path.Combine(sFileDirectory, sCopyPath);
        File.Copy(m_sEmptyTAF, sCopyPath, true);
        File.SetAttributes(sCopyPath, File.GetAttributes(sCopyPath) & ~(FileAttributes.ReadOnly));
      }
      catch(IOException IOExc) {
        Logger.Write(this.NodeName, ILogWriter.MessageType.ErrorMessage, "ABORT", IOExc.ToString());
        return false;
      }

      // The first key that fails stops the remaining writes and returns the TAF path for the
      // caller's warning; copies already made stay on disk.
      if(!Misc.WriteProfileString(sCopyPath, sSECTION, "XInsertionPoint", sInsertionX)) {
        sBckFileName = sCopyPath;
        return false;
      }
      if(!Misc.WriteProfileString(sCopyPath, sSECTION, "YInsertionPoint", sInsertionY)) {
        sBckFileName = sCopyPath;
        return false;
      }
      if(!Misc.WriteProfileString(sCopyPath, sSECTION, "Units", sUnits)) {
        sBckFileName = sCopyPath;
        return false;
      }
      if(!Misc.WriteProfileString(sCopyPath, sSECTION, "XScale", sScaleXRes)) {
        sBckFileName = sCopyPath;
        return false;
      }
      if(!Misc.WriteProfileString(sCopyPath, sSECTION, "YScale", sScaleYRes)) {
        sBckFileName = sCopyPath;
        return false;
      }
      return true;
    }
    #endregion

  }

}
