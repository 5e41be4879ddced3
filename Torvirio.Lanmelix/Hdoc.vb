' Opens and closes a native object/document database and moves its data to and from XML: it
' exports hierarchies and documents, imports XML, and finds objects that match field conditions.
' InitHDComponents must run first, because it registers the native libraries, opens the database
' and creates the connector that every export, import and configuration call uses.
' UninitializeHDComponents, which Dispose also calls, undoes those steps in reverse order. The
' exports pick a start object, and if that object is missing they climb the input XML to an
' existing ancestor or to the tree root, setting the down-level count to 0. They build an MSXML
' document and convert it to System.Xml. The extended export can also run a replication profile
' into a directory, turn drawing files into SVG, swap the ObjectTypes section for the exported
' hierarchy and then delete the intermediate files.
Option Explicit On
Imports HDocBase
Imports XMLConnector
Imports DalriLio
Imports TSLDBTreeDef
Imports TSLDBA
Imports MSXML2
Imports System.Reflection
Imports System.IO
Imports System.Globalization
Imports Replicator

Public Class Hdoc
   Implements IDisposable

   Public Const LopAnd As Integer = 0
   Public Const LopOR As Integer = 1
   Public Const LopAndNot As Integer = 2
   Public Const LopORNot As Integer = 3

   Public Const BopEQ As Integer = 0
   Public Const BopNotEQ As Integer = 1
   Public Const BopLike As Integer = 2
   Public Const BopNotLike As Integer = 3
   Public Const BopBeginsWith As Integer = 4
   Public Const BopContains As Integer = 5
   Public Const BopIsNull As Integer = 6
   Public Const BopIN As Integer = 7
   Public Const BopEQStr As Integer = 8
   Public Const BopLT As Integer = 9
   Public Const BopGT As Integer = 10
   Public Const BopLE As Integer = 11
   Public Const BopGE As Integer = 12

   Public Const QuerySelect As Integer = 0
   Public Const QueryUpdate As Integer = 1
   Public Const QueryDelete As Integer = 2
   Public Const QueryInsert As Integer = 3

   ''' <summary>
   ''' Name of the package file that the replication profile writes into the export directory;
   ''' CleanupOutputDir deletes it again afterwards.
   ''' </summary>
   Private Const Package_File As String = "FI2002Pkg.xml"

   ' constructor sets member variables
   Public Sub New(ByVal node As Base.ProcessingNode)
      ' The node supplies the logger and node name used for every start and end message; the
      ' database is not opened here, so InitHDComponents must be called before any export, import
      ' or search.
      m_Node = node
   End Sub

   ' methods
   Public ReadOnly Property IniFileName() As String
      Get
         ' Set by InitHDComponents; UninitializeHDComponents clears it to an empty string only
         ' when a database had actually been opened.
         Return m_sIniFile
      End Get
   End Property

   Public ReadOnly Property UserName() As String
      Get
         Return m_sUser
      End Get
   End Property

   <CLSCompliant(False)> _
   Public Function ExportObjectsToXml(ByVal xmlHdoc As MSXML2.DOMDocument30, _
                                      ByVal hobject As HObject, _
                                      ByVal downLevels As Integer, _
                                      ByVal upLevels As Integer, _
                                      ByVal optionsMask As Long) As MSXML2.IXMLDOMElement

      ' Thin pass-through to the connector, stamped with the current database user name; the
      ' returned element is created for xmlHdoc, but attaching it is left to the caller.
      Return m_Conn.ExportObjectsToXML(m_HDBase.GetDBA().GetUserName(), m_HDBase, xmlHdoc, hobject, downLevels, upLevels, optionsMask)

   End Function

   <CLSCompliant(False)> _
   Public Function ExportExtended(ByVal xmlInputHObj As Xml.XmlElement, _
                                 ByVal hierarchyName As String, _
                                 ByVal objectOnly As Boolean, _
                                 ByVal directory As String, _
                                 ByVal classInfos As Base.ClassInfoCollection) As MSXML2.DOMDocument30

      ' The element's Class attribute gives the type, and storing the wrapper in m_hoInputXML lets
      ' GetHobjectFromParams walk this same input when the requested object no longer exists.
      Dim typeName As String = xmlInputHObj.GetAttribute("Class")
      m_hoInputXML = New HobjectXml(xmlInputHObj)
      Dim keys As Hashtable = Base.Misc.GetObjectAttributes(xmlInputHObj, typeName, "", classInfos)

      Return ExportExtended(hierarchyName, typeName, keys, objectOnly, directory)

   End Function

   <CLSCompliant(False)> _
   Public Function ExportExtended(ByVal hierarchyName As String, _
                                 ByVal typeName As String, _
                                 ByVal keys As Hashtable, _
                                 ByVal objectOnly As Boolean, _
                                 ByVal directory As String) As MSXML2.DOMDocument30

      Dim conn As New XMLConnector.Connector
      Dim xmlDoc As MSXML2.DOMDocument30 = Nothing
      Dim xmlHD As MSXML2.DOMDocument30
      Dim hdr As MSXML2.IXMLDOMElement

      ' Only one attribute allowed
      Dim keyFieldName As String = ""
      Dim keyFieldValue As String = ""
      ' Only the first entry the Hashtable enumerator yields is used, so with several keys the
      ' choice follows hash order; with an empty table MoveNext returns False and reading Key
      ' throws.
      If Not typeName = "Root" Then
         Dim enumerator As IDictionaryEnumerator = keys.GetEnumerator()
         enumerator.MoveNext()
         keyFieldName = CStr(enumerator.Key)
         keyFieldValue = CStr(enumerator.Value)
      End If

      xmlHD = New MSXML2.DOMDocument30()
      xmlHD.createProcessingInstruction("xml", "version=""1.0""")
      ' Export the object-only extra header, if required
      If objectOnly Then
         ' Object-only mode runs no replication, so xmlDoc stays Nothing and the directory is
         ' never touched.
         hdr = xmlHD.appendChild(conn.GetHDocHeader(xmlHD))
      Else
         ' An rpl file must be created in the output directory via replication.
         ' This rpl file is also the source of the header xml
         xmlHD = ExportUsingProfile(directory, xmlDoc, hierarchyName, _
                                   typeName, keyFieldName, keyFieldValue)
         ' ExportUsingProfile returns Nothing when replication did not succeed, so nothing below
         ' runs and no files are cleaned up.
         If xmlHD Is Nothing Then Return Nothing
         ' Before going on, fix up .tvd files in the export dir
         FixTVDFiles(xmlHD, directory)

         ' The loaded data file's HDocDatabase element serves as the header that later receives
         ' the Hierarchies element.
         hdr = DirectCast(xmlHD.selectSingleNode("HDocDatabase"), IXMLDOMElement)
      End If

      ' Create a new extra 'Hierarchies' element, so that we can plop 
      ' in the object stuff, and add it to the header 
      Dim iDownLevels As Long = -1
      ' The down-level count and the export mask go to ExportObjectsToXML unchanged, except
      ' that the down-level count becomes 0 when the lookup below falls back to another object.
      Dim lExportMask As Long = HObjectExportXMLMasks.hobjxmlExportNulls
      Dim ho As HObject

      ' A Root type always exports from the named tree's root with unlimited down levels (-1); any
      ' other type goes through the key lookup, which may lower iDownLevels to 0.
      If typeName = "Root" Then
         ho = m_HDBase.GetDBTreeRun().GetDBTree(hierarchyName).GetRoot()
      Else
         ho = GetHobjectFromParams(hierarchyName, typeName, keyFieldValue, iDownLevels)
         If ho Is Nothing Then
            ho = m_HDBase.GetDBTreeRun().GetDBTree(hierarchyName).GetRoot()
            iDownLevels = 0
         End If
      End If

      Dim oParent As IXMLDOMElement = xmlHD.createElement("Hierarchies")
      ' An up-level count of -1 is passed, so no limit is placed on how many ancestors are
      ' included above the start object.
      Dim e As IXMLDOMElement = conn.ExportObjectsToXML( _
                              m_HDBase.GetDBA().GetUserName(), _
                              m_HDBase, _
                              xmlHD, _
                              ho, _
                              iDownLevels, _
                              -1, _
                              lExportMask)
      oParent.appendChild(e)
      ' If objects were exported only, then append the exported Hierarchy 
      ' xml directly to the header, otherwise (if replication was also 
      ' performed) add extra element to the replicated XML
      If objectOnly Then
         hdr.appendChild(oParent)
      Else
         ' Get the ObjectTypes element of the replicated XML
         ' replace the ObjectTypes element by the extra node
         Dim oOTParent As IXMLDOMElement = _
            DirectCast(xmlHD.selectSingleNode("/HDocDatabase/ObjectTypes"), IXMLDOMElement)

         ' The replicated XML must contain /HDocDatabase/ObjectTypes; the exported Hierarchies
         ' element takes its place in the same parent and at the same position.
         oOTParent.parentNode.replaceChild(oParent, oOTParent)

         ' If -a came with-x option, cleanup the output dir from unneeded 
         ' (spotdoc, manual, zip) files. In objectOnly mode No replication
         ' was done, so this works
         CleanupOutputDir(xmlDoc, directory)

      End If

      Return xmlHD

   End Function

   Private Function ExportUsingProfile(ByVal sDir As String, _
                                       ByRef xdPkg As MSXML2.DOMDocument30, _
                                       ByVal sHierName As String, _
                                       ByVal sTypeName As String, _
                                       ByVal sKeyFieldName As String, _
                                       ByVal sKeyFieldValue As String) As MSXML2.DOMDocument30

      ' Load the xml produced by replication profile
      ' The xml file name is part of the .rpl file

      Dim profile As New Replicator.ReplicationProfile
      Dim sPkgFile As String
      Dim sFNode As String
      Dim sFile As String
      Dim xdData As MSXML2.DOMDocument30 = Nothing


      ' The profile XML is built as text: a start object list holding one ObjectAttr for the key
      ' is added only for a named, non-Root type, and the hierarchy element is always added.
      Dim sXml As String = "<ReplicationProfile>" _
                           & "  <ReplicationParams>"
      'Add profile startobjects parameters, if needed
      If Not (sTypeName = "" Or sTypeName = "Root") Then
         sXml = sXml & "    <ObjectList>" _
                          & "      <ObjectType Name=""" & sTypeName & """>" _
                          & "        <DBObject>" _
                          & "          <ObjectAttr Name=""" & sKeyFieldName _
                                 & """ Value=""" & sKeyFieldValue & """ />" _
                          & "        </DBObject>" _
                          & "      </ObjectType>" _
                          & "    </ObjectList>"
      End If
      sXml = sXml & "    <Hierarchies><Hierarchy Name=""" & sHierName & """/></Hierarchies>" _
                  & "  </ReplicationParams>" _
                  & "</ReplicationProfile>"

      profile.SetAllContentXML(sXml)

      'Add profile startobject options
      If sTypeName = "" Or sTypeName = "Root" Then
         ' Without a start object list the profile is told to take all objects instead.
         profile.SetOption("AllObjects", "1")
      End If

      ' The same fixed option set is applied to every run; only AllObjects depends on the input.
      profile.SetOption("AllDocsForObj", "0")
      profile.SetOption("SpotDocLinks", "0")
      profile.SetOption("ExtendDocSet", "0")
      profile.SetOption("SubTrees", "1")
      profile.SetOption("ObjectSets", "1")
      profile.SetOption("ObjectSetLinks", "1")
      profile.SetOption("Spots", "1")
      profile.SetOption("Redlining", "0")
      profile.SetOption("Presentations", "0")
      profile.SetOption("SymbolLibrary", "0")
      profile.SetOption("Icons", "0")
      profile.SetOption("ConnectedObjectSets", "1")
      profile.SetOption("ObjectSetsContents", "1")
      profile.SetOption("FullParentData", "1")
      profile.SetOption("FullObjSetContentsData", "0")
      profile.SetOption("AllVersions", "0")
      profile.SetOption("DocSetsMode", "0")
      profile.SetOption("ContainedObjectSets", "0")

      ' Filtering and incremental mode are switched off, so each run is a full replication.
      profile.SetFilter(False)
      profile.SetIncremental(False)

      sPkgFile = Path.Combine(sDir, Package_File)

      ' The destination is the export directory, and the package file path inside it is passed
      ' explicitly so that it can be loaded back below.
      profile.SetDestinationTypeFile(sDir, "", sPkgFile, "", "")

      ' If Execute does not return True, xdPkg is left as passed in and xdData stays Nothing,
      ' which tells ExportExtended to stop.
      If profile.Execute(m_HDBase, _
                         Replicator.ParamsSide.psClientSide) = True Then

         xdPkg = New MSXML2.DOMDocument30Class()
         xdPkg.load(sPkgFile)

         ' Find the filename of HDocData, load it into a DOMDocument() object, 
         ' deleting the old HDocData file at the same time
         sFNode = xdPkg.selectSingleNode("//file[@type='HDocData']/@name").text
         xdData = New MSXML2.DOMDocument30Class
         sFile = Path.Combine(sDir, sFNode)
         ' load returns False rather than throwing on a missing or malformed file, so the failure
         ' is turned into an exception that names the path.
         If Not xdData.load(sFile) Then
            Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                  "ExportUsingProfile: Cannot load XML file: '{0}'.", sFile))
         End If
      End If

      Return xdData

   End Function

   ''' <summary>
   ''' Replaces every Spots element in the replicated data with SVG that a drawing object produces
   ''' from the file named in that element's File attribute.
   ''' </summary>
   Private Shared Sub FixTVDFiles(ByVal xd As MSXML2.DOMDocument30, _
                                  ByVal sDir As String)

      Dim oParent As MSXML2.IXMLDOMElement
      Dim sFile As String
      Dim oADrw As Object
      Dim e As MSXML2.IXMLDOMElement

      'Update svg contents from tdv for all Spots in the rpl result
      For Each oParent In xd.selectNodes("//Spots")

         e = DirectCast(oParent.parentNode, MSXML2.IXMLDOMElement)
         sFile = CStr(oParent.getAttribute("File"))
         sFile = System.IO.Path.Combine(sDir, sFile)

         ' The drawing component is created through late binding by ProgID, so its Load and
         ' ExportSVG calls are resolved at run time.
         oADrw = CreateObject("TSLVDB.ADrawing")
         oADrw.Load(sFile)

         ' The Spots element is removed before ExportSVG writes into the same parent, so the
         ' parent ends up holding the SVG output in place of the file reference.
         e.removeChild(oParent)
         oADrw.ExportSVG(e)

      Next

   End Sub

   ''' <summary>
   ''' Deletes the replication by-products: every listed file ending in .tvd, the HDocData file, and
   ''' finally the package file itself.
   ''' </summary>
   Private Shared Sub CleanupOutputDir(ByVal xdPkg As MSXML2.DOMDocument30, _
                                       ByVal sDir As String)

      Dim sFNode As String

      For Each ele As MSXML2.IXMLDOMElement In xdPkg.selectNodes("//file")
         sFNode = CStr(ele.getAttribute("name"))
         ' Like does a pattern match, so "a.tvd" matches but "a.tvd.bak" does not.
         If sFNode Like "*.tvd" Then
            File.Delete(Path.Combine(sDir, sFNode))
         End If
      Next

      ' The package must contain an HDocData file entry, the same one ExportUsingProfile loaded
      ' earlier.
      Dim xe As MSXML2.IXMLDOMElement = _
      DirectCast(xdPkg.selectSingleNode("//file[@type='HDocData']"), MSXML2.IXMLDOMElement)

      sFNode = CStr(xe.getAttribute("name"))

      File.Delete(Path.Combine(sDir, sFNode))
      ' The package file goes last; its contents are already in xdPkg, so the loop above does not
      ' depend on it.
      File.Delete(Path.Combine(sDir, Package_File))

   End Sub


   ''' <summary>
   ''' Exports the hierarchy below the configured root object into a fresh MSXML document,
   ''' optionally adds one document's XML, and returns the result as a System.Xml element.
   ''' </summary>
   Public Function Export(ByVal inputXml As HobjectXml, _
                          ByVal exportRootObject As ObjectInfo, _
                          ByVal isObjectOnly As Boolean, _
                          ByVal downLevels As Long, _
                          ByVal upLevels As Long, _
                          ByVal isExportDocuments As Boolean) As Xml.XmlElement

      Dim xdHDoc As New DOMDocument30Class
      Dim sLogDocFileId As String = ""
      Dim lLogDocTypeId As Long = 0

      m_Node.Logger.Write(m_Node.NodeName, _
      Base.ILogWriter.MessageType.InfoMessage, _
      MsgIds.Id.miActionStart.ToString(), _
      "Preparing for export from HyperDoc.")

      ' Both inputs are stored in fields because GetHobject and GetHobjectFromParams read them
      ' from there, not from parameters.
      If inputXml Is Nothing Then Throw New System.ArgumentNullException("inputXml", _
                                                                         "inputXml object is nothing.")
      m_hoInputXML = inputXml

      If exportRootObject Is Nothing Then Throw New System.ArgumentNullException("exportRootObject", _
                                                                                "exportRootObject object is nothing.")
      m_ExportRootObj = exportRootObject

      Dim xmlPI As IXMLDOMProcessingInstruction = xdHDoc.createProcessingInstruction("xml", "version=""1.0""")
      xdHDoc.appendChild(xmlPI)

      'DocMan
      Dim DocMan As TSLDocMan.DocumentDatabase = m_HDBase.GetDocMan()
      ' The document manager is obtained before the Try block so that the Finally block can
      ' release it through UnInitDocMan whether the export succeeds or throws.
      Try

         Dim hd As IXMLDOMElement = AppendHDocXMLHeader(xdHDoc, isObjectOnly)

         Dim hierarchiesNode As IXMLDOMElement = xdHDoc.createElement("Hierarchies")


         ' downLevels is passed ByRef and becomes 0 when the lookup falls back to a parent or the
         ' root, so the following export then includes only that fallback object without
         ' descendants.
         Dim ho As HObject = GetHobject(downLevels)

         ' Both level counts are narrowed from Long to Integer; a value outside the Integer range
         ' raises OverflowException before any export happens.
         Dim e As IXMLDOMElement = ExportObjectsToXml(xdHDoc, ho, CType(downLevels, Integer), CType(upLevels, Integer), HObjectExportXMLMasks.hobjxmlExportNulls)
         If e Is Nothing Then
            Throw New LanmelixException("Export from HyperDoc has failed.")
         End If

         hierarchiesNode.appendChild(e)
         ' AppendHDocXMLHeader returns a header element only in object-only mode; otherwise the
         ' Hierarchies element becomes the document element and takes the header's place.
         If isObjectOnly Then
            hd.appendChild(hierarchiesNode)
         Else
            xdHDoc.appendChild(hierarchiesNode)
            hd = hierarchiesNode
         End If

         ' Add extra document element, if required
         If isExportDocuments Then
            ' The //LogDoc search covers the whole input document, not just the subtree of the
            ' element; if no LogDoc exists, the ID stays empty and the type stays 0.
            Dim xeLogDoc As Xml.XmlElement = DirectCast(inputXml.Element.SelectSingleNode("//LogDoc"), Xml.XmlElement)
            Dim sDocType As String
            If Not xeLogDoc Is Nothing Then
               sLogDocFileId = xeLogDoc.GetAttribute("ID")
               sDocType = xeLogDoc.GetAttribute("DocType")
               ' A non-numeric DocType such as "abc" falls back to type 0, while "12" becomes 12.
               If IsNumeric(sDocType) Then
                  lLogDocTypeId = CLng(sDocType)
               Else
                  lLogDocTypeId = 0
               End If
            End If
            ' If no Doc attr used, then the default '*ALLDOCS*' should be used
            ' The default actions are: 
            Dim sookCode As Long = 47
            Dim erCode As Long = -1

            ' Documents are exported only when the manager finds the ID; otherwise the result
            ' contains hierarchies alone, and no error is raised.
            If Not DocMan.FindDocument(sLogDocFileId) Is Nothing Then
               ' No db update (future db changing-retrieving functionality will fill in this info) 
               Dim odbo As DalriLio.HObject = Nothing
               Dim e2 As IXMLDOMElement = m_Conn.ExportDocsToXML(xdHDoc, _
                                                                 sLogDocFileId, _
                                                                 lLogDocTypeId, _
                                                                 odbo, _
                                                                 Nothing, _
                                                                 m_HDBase, _
                                                                 erCode, _
                                                                 m_sUser, _
                                                                 True, _
                                                                 sookCode)
               If e2 IsNot Nothing Then
                  ' Append the new element containing doc to hdoc
                  hd.appendChild(e2)
               End If

            End If

         End If

         ' The MSXML document is serialised and parsed again into System.Xml, so the returned
         ' element no longer shares any state with xdHDoc.
         Dim xeResult As Xml.XmlElement = ConvertDOMXML(xdHDoc)

         m_Node.Logger.Write(m_Node.NodeName, _
                             Base.ILogWriter.MessageType.InfoMessage, _
                             MsgIds.Id.miActionEnd.ToString(), _
                             "Export from HyperDoc was successful.")

         Return xeResult

      Finally
         DocMan = Nothing
         m_HDBase.UnInitDocMan()
      End Try
   End Function

   ''' <summary>
   ''' Exports one document by ID and type using the same connector call and fixed codes as Export,
   ''' with the document manager acquired and released around it.
   ''' </summary>
   Public Function ExportDoc(ByVal documentId As String, ByVal typeId As Long) As Xml.XmlElement
      Dim xeDoc As IXMLDOMElement = Nothing

      ' DocMan
      Dim DocMan As TSLDocMan.DocumentDatabase = m_HDBase.GetDocMan()
      Try
         ' If no Doc attr used, then the default '*ALLDOCS*' should be used
         ' The default actions are:
         Dim sookCode As Long = 47
         Dim erCode As Long = -1

         If Not DocMan.FindDocument(documentId) Is Nothing Then
            'No db update (future db changing-retrieving functionality will fill in this info)
            Dim odbo As DalriLio.HObject = Nothing

            Dim xd As New DOMDocument30Class()

            xeDoc = m_Conn.ExportDocsToXML(xd, _
                                          documentId, _
                                          typeId, _
                                          odbo, _
                                          Nothing, _
                                          m_HDBase, _
                                          erCode, _
                                          m_sUser, _
                                          True, _
                                          sookCode)

         End If

      Finally
         DocMan = Nothing
         m_HDBase.UnInitDocMan()
      End Try

      ' xeDoc stays Nothing when the document ID is not found; that value is passed on to the
      ' conversion as it is.
      Return Base.Misc.ConvertMSXmlToNet(xeDoc)

   End Function

   ''' <summary>
   ''' Imports connector XML into the database after applying edition flags; the document manager is
   ''' set to copy documents on attach for the import's duration.
   ''' </summary>
   <CLSCompliant(False)> _
   Public Sub Import(ByVal xmlImport As MSXML2.IXMLDOMElement, _
                     ByVal options As Long)

      Dim DocMan As TSLDocMan.DocumentDatabase

      m_Node.Logger.Write(m_Node.NodeName, _
         Base.ILogWriter.MessageType.InfoMessage, _
         MsgIds.Id.miActionStart.ToString(), _
         String.Format(CultureInfo.CurrentCulture, _
                        "Preparing for import to HyperDoc. EditionFlags='{0}'", _
                        options))

      ' Set Hdoc Edition Flags, if possible
      ' ftSuppressHistoryProps   = $00000001 or 1 ' Don't import the object history properties
      ' ftSkipRedlineProps       = $00000002 or 2 
      ' ftOverwriteOwnerProps   = $00000004 or 4
      ' ftOverwriteCreatorProps = $00000008 or 8
      ' ftOverwriteDateProps    = $00000010 or 16
      If options > -1 And options < 32 Then
         ' Only values from 0 to 31 are applied, which covers every combination of the five listed
         ' flags; -1, 32 or larger values leave the current flags unchanged.
         NativeMethods.VDB_SetEditionFlags(CType(options, UInteger))
      End If

      DocMan = m_HDBase.GetDocMan()
      ' Set before ImportFromXML so that documents attached during the import are copied.
      DocMan.SetCopyDocsOnAttach(True)
      Try
         m_Conn.ImportFromXML(xmlImport, m_HDBase)
         m_Node.Logger.Write(m_Node.NodeName, _
                             Base.ILogWriter.MessageType.InfoMessage, _
                             MsgIds.Id.miActionEnd.ToString(), _
                             "Import to HyperDoc was successful.")

      Finally
         DocMan = Nothing
         m_HDBase.UnInitDocMan()
      End Try
   End Sub


   ''' <summary>
   ''' Returns the connector header element, already appended to the document, in object-only mode;
   ''' otherwise it returns Nothing and adds nothing.
   ''' </summary>
   Private Function AppendHDocXMLHeader(ByVal xdHDoc As MSXML2.DOMDocument30, _
                   ByVal fObjOnly As Boolean) As MSXML2.IXMLDOMElement

      Dim hdr As MSXML2.IXMLDOMElement = Nothing

      If fObjOnly Then
         hdr = xdHDoc.appendChild(m_Conn.GetHDocHeader(xdHDoc))
      End If

      Return hdr

   End Function

   ''' <summary>
   ''' Resolves the start object from m_ExportRootObj and m_hoInputXML, so Export must have set both
   ''' fields; iDownLevels is reset to 0 whenever a fallback object is chosen.
   ''' </summary>
   Private Function GetHobject( _
                               ByRef iDownLevels As Long _
                               ) As DalriLio.HObject

      ' Figure out the root object
      ' If skip, the root is the hierarchy tree root,
      ' otherwise get the object from the command line params

      Dim ho As HObject
      If m_ExportRootObj.ObjTypeName = "Root" Then
         ho = m_HDBase.GetDBTreeRun().GetDBTree(m_hoInputXML.HierarchyName()).GetRoot()
      Else
         ho = GetHobjectFromParams(m_hoInputXML.HierarchyName(), _
                                      m_ExportRootObj.ObjTypeName, _
                                      m_ExportRootObj.KeyFieldValue, _
                                      iDownLevels)
         If ho Is Nothing Then
            ho = m_HDBase.GetDBTreeRun().GetDBTree(m_hoInputXML.HierarchyName()).GetRoot()
            iDownLevels = 0
         End If
      End If

      ' This throws only when even the tree root could not be obtained.
      If ho Is Nothing Then
         Throw New LanmelixException("Preparing export from HyperDoc has failed.")
      End If

      Return ho

   End Function

   ''' <summary>
   ''' Finds the object of sTypeName whose single key field equals sKeyFieldValue. If it is missing,
   ''' the method climbs the input XML to the parent type and retries, until an existing object or
   ''' Root is reached.
   ''' </summary>
   Private Function GetHobjectFromParams(ByVal sHierName As String, _
                                         ByVal sTypeName As String, _
                                         ByVal sKeyFieldValue As String, _
                                         ByRef lDownLevels As Long) As HObject

      ' Get all params
      Dim dbt As DBTreeRun = GetDBTreeRun()
      Dim ot As ObjType = GetObjType(sTypeName)
      Dim kd As KeyDef = GetKeyDef(sTypeName)

      ' Create a Key Value for searching for this object
      Dim keys As VB6Comp.VB6Coll = New VB6Comp.VB6Coll()
      ' The key collection holds one value at position 1, matching the first key field that
      ' GetKeyFieldName also uses; additional key fields are not filled.
      keys.AddStrKeyInt(sKeyFieldValue, 1)

      Dim keyVal As KeyValue = New KeyValue()
      keyVal.Init(kd, keys.GetColl())

      ' Test if the object exists 
      ' (it may not exist if ITD conditions were false during import)
      Dim foundObject As DBObject = dbt.GetExistingObject(ot, keyVal)
      ' After any miss, lDownLevels is 0 for the rest of the climb, so an ancestor found later is
      ' exported alone.
      If foundObject Is Nothing Then
         lDownLevels = 0

         ' Selects the first HObject in the input that has a direct child HObject of the requested
         ' class; that element's Class gives the parent type, whatever key value the child holds.
         Dim xe As Xml.XmlElement = _
         DirectCast(m_hoInputXML.Element.SelectSingleNode("//HObject[HObject/@Class='" + sTypeName + "']"), _
         Xml.XmlElement)

         If xe Is Nothing Then
            Throw New ArgumentException(String.Format(CultureInfo.CurrentCulture, "Improper 'ExportRootObject = {0}' in config file.", sTypeName))
         End If

         Dim sFKeyValue As String
         Dim sParentType As String = xe.GetAttribute("Class")
         If sParentType <> "Root" Then
            Dim sKeyFieldName As String = GetKeyFieldName(sParentType)
            ' Attribute names in the input are matched in upper case, so a key field named "Id" is
            ' looked up as ObjectAttr[@Name='ID']; the parent element must carry that attribute.
            xe = DirectCast(xe.SelectSingleNode("ObjectAttr[@Name='" + UCase(sKeyFieldName) + "']"), _
            Xml.XmlElement)
            sFKeyValue = xe.GetAttribute("Value")
            ' Each recursion moves one level up the input XML, so the chain ends at an existing
            ' object, at a Root parent, or with the ArgumentException above.
            Return GetHobjectFromParams(sHierName, sParentType, sFKeyValue, lDownLevels)
         Else
            Return dbt.GetDBTree(sHierName).GetRoot()
         End If
      End If

      ' Get the object from the tree
      Return dbt.GetDBTree(sHierName).FindObject(foundObject)

   End Function

   ''' <summary>
   ''' Round-trips through the serialised text; the returned element is the document element, so
   ''' processing instructions before it are not part of the result.
   ''' </summary>
   Private Shared Function ConvertDOMXML(ByVal xdDOM As MSXML2.DOMDocument) As Xml.XmlElement

      Dim xd As New Xml.XmlDocument
      xd.LoadXml(xdDOM.xml)
      Return xd.DocumentElement

   End Function

   ''' <summary>
   ''' Order matters here: native libraries are registered and the ini file and application name are
   ''' set before the base object opens the database, and InitTools runs before the connector is
   ''' created.
   ''' </summary>
   Public Sub InitHDComponents(ByVal iniFileName As String, _
                        ByVal userName As String, _
                        ByVal password As String)

      ' Create and initialize HDocBase Base class, to access HyperDoc, etc.
      ' Register function is needed for licensing
      m_Node.Logger.Write(m_Node.NodeName, _
         Base.ILogWriter.MessageType.InfoMessage, _
         MsgIds.Id.miActionStart.ToString(), _
         "Database opening started.")

      m_sIniFile = iniFileName
      m_sUser = userName

      ' Function calls
      TslRegister()

      Dim iRetVal As Integer

      iRetVal = NativeMethods.BTL_Register(0)
      iRetVal = NativeMethods.BTL_SetIniFileName(iniFileName)
      iRetVal = NativeMethods.BTL_SetAppName("Torvirio Data Exchange Manager")

      m_HDBase = New HDocBase.Base()

      Dim e As Object = Reflection.Missing.Value
      ' Reflection.Missing.Value fills the last optional COM argument; a Nothing result means the
      ' open failed.
      m_DBMain = CType(m_HDBase.OpenDB(userName, _
                                        password, _
                                        "3.2", _
                                        False, _
                                        iniFileName, _
                                        "", _
                                        e), _
                        TSLDBA.DBA)

      ' m_HDBase is already assigned at this point, so UninitializeHDComponents still releases
      ' tools and unregisters the libraries after this exception, but skips CloseDB.
      If m_DBMain Is Nothing Then
         Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
            "Cannot open database: user name '{0}', ini file name '{1}'.", _
            userName, iniFileName))
      End If

      m_Node.Logger.Write(m_Node.NodeName, _
      Base.ILogWriter.MessageType.InfoMessage, _
      MsgIds.Id.miActionEnd.ToString(), _
      "Database has been opened successfully.")

      ' Without this call the DocMan methods fail in Release() (e.g. with a TSL9106 in the TSLDocMan)
      If Not m_HDBase.InitTools(m_DBMain) Then
         Throw New LanmelixException("InitTools function has failed.")
      End If

      ' The connector is created last, so every connector-based method throws
      ' NullReferenceException until initialisation has completed.
      m_Conn = New Connector()

   End Sub

   ''' <summary>
   ''' Mirrors InitHDComponents in reverse; the early exit makes a second call, or a call after a
   ''' failed initialisation that never created the base object, do nothing.
   ''' </summary>
   Public Sub UninitializeHDComponents()

      ' Exit if already disposed
      If m_HDBase Is Nothing Then
         Exit Sub
      End If

      m_Conn = Nothing

      ' Tools are released before the database is closed, the reverse of their setup order.
      m_HDBase.UnInitTools()

      If Not m_DBMain Is Nothing Then
         m_HDBase.CloseDB()
         m_DBMain = Nothing
         m_sIniFile = ""
         m_sUser = ""
      End If
      m_HDBase = Nothing

      ' The native libraries are unregistered last, in the reverse of their registration order,
      ' after every object that could use them has been released.
      Dim iRetVal As Integer = NativeMethods.BTL_UnRegister(0)

      TslUnregister()

   End Sub

   ''' <summary>
   ''' Returns the name of the first field in the type's key definition; an unknown type throws in
   ''' GetObjType, and an empty name throws here.
   ''' </summary>
   Public Function GetKeyFieldName(ByVal typeName As String) As String
      Dim kd As KeyDef = GetKeyDef(typeName)
      Dim keyFieldName As String = kd.Item(1).GetName()
      If keyFieldName.Length = 0 Then
         Throw New LanmelixException("KeyFieldName is empty.")
      Else
         Return keyFieldName
      End If
   End Function

   ''' <summary>
   ''' Wraps the base lookup so that a missing tree run surfaces as a named exception instead of a
   ''' later NullReferenceException.
   ''' </summary>
   Private Function GetDBTreeRun() As DBTreeRun

      Dim dbr As DBTreeRun = m_HDBase.GetDBTreeRun()

      If dbr Is Nothing Then
         Throw New LanmelixException("DBTreeRun is nothing.")
      Else
         Return dbr
      End If

   End Function

   ''' <summary>
   ''' Looks up the type by name in the tree definition's type collection and turns a Nothing result
   ''' into an exception naming the type.
   ''' </summary>
   Private Function GetObjType(ByVal sTypeName As String) As ObjType

      Dim ot As ObjType = GetDBTreeRun().GetDBTreeDef().GetObjTypes().Item(sTypeName)
      If ot Is Nothing Then
         Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                               "ObjType '{0}' does not exist.", _
                                               sTypeName))
      Else
         Return ot
      End If

   End Function

   ''' <summary>
   ''' Turns a type without a key definition into an exception, so that callers can use Item(1) on
   ''' the result directly.
   ''' </summary>
   Private Function GetKeyDef(ByVal sTypeName As String) As KeyDef

      Dim ot As ObjType = GetObjType(sTypeName)
      Dim kd As KeyDef = ot.GetKeyDef()
      If kd Is Nothing Then
         Throw New LanmelixException("KeyDef is nothing.")
      Else
         Return kd
      End If
   End Function

   ''' <summary>
   ''' Builds one find condition per HdocCondition, runs a single find over the class, and returns
   ''' the matching objects as seen in the named hierarchy; the conditions are passed as one
   ''' collection.
   ''' </summary>
   Public Function FindObjectInHdoc(ByVal hierarchyName As String, _
                                    ByVal objectClass As String, _
                                    ByVal conditions() As HdocCondition) As ArrayList

      Dim ho As FindObj = New FindObjClass()
      Dim hColl As VB6Comp.VB6Coll = New VB6Comp.VB6Coll()

      Dim dbr As DBTreeRun = m_HDBase.GetDBTreeRun()
      Dim dbd As DBTreeDef = dbr.GetDBTreeDef()

      Dim ot As ObjType = dbd.GetObjTypes().Item(objectClass)
      If ot Is Nothing Then
         Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                               "FindObjectInHDoc: Class '{0}' is not defined in HyperDoc.", _
                                               objectClass))
      End If

      ' A field that cannot be resolved on the class or any base class aborts the whole search
      ' before any find runs.
      For Each itdCond As HdocCondition In conditions
         Dim fc As FindCond = PrepareCondition(ot, _
                                               itdCond.ObjectField, _
                                               itdCond.MatchMode, _
                                               itdCond.ValueToFind)
         If fc Is Nothing Then
            Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                  "FindObjectInHDoc: Attribute definition for field '{0}' not found in HyperDoc (probably missing entry in 'HDocObjectFields' table).", _
                                                  itdCond.ObjectField))
         End If
         hColl.AddObjKeyNo(fc)
      Next

      ' A Nothing set and an empty set both produce an empty ArrayList, the empty set through the
      ' count check in ScanObjectSet.
      Dim hobjSet As HObjSet = ho.Find(dbr, ot, hColl.GetColl())
      If hobjSet Is Nothing Then
         Return New ArrayList()
      Else
         Return ScanObjectSet(dbr, hobjSet, hierarchyName)
      End If

   End Function

   ''' <summary>
   ''' Returns Nothing when the field exists on neither the type nor its base types; otherwise it
   ''' returns a condition that carries the match mode and the search text.
   ''' </summary>
   Private Shared Function PrepareCondition(ByVal ot As ObjType, _
                                            ByVal sObjectField As String, _
                                            ByVal iMatch As Integer, _
                                            ByVal sFindString As String) As FindCond

      Dim fc As New FindCond()
      Dim ad As AttribDef

      ' Starts at the given type and climbs GetBaseType, so the nearest level that defines the
      ' field wins; each level first merges form and key attributes so those fields can be found
      ' too.
      Do While Not ot Is Nothing
         With ot
            .AddAttribDefsFromFormDef() ' TT
            .AddKeyFieldsToObjTypeAttrs(.GetKeyDef()) ' TT
            ad = .Item(sObjectField)
            If Not ad Is Nothing Then
               fc.m_AttribDef = ad
               fc.m_ObjType = ot
               ot.AddAttribDefOnTheProperLevel(fc.m_AttribDef)
               Exit Do
            End If
            ot = .GetBaseType() ' TT
         End With
      Loop

      If fc.m_AttribDef Is Nothing Then
         Return Nothing
      End If

      ' Convert the Find string to Int if the type of Find Field is Int
      Select Case fc.m_AttribDef.GetDataType()
         Case 4, 5, 14
            ' Val reads the leading number and ignores spaces, so " 42 units" becomes "42" and
            ' "abc" becomes "0".
            sFindString = CStr(Val(sFindString))
      End Select

      ' CShort throws OverflowException for match modes outside the Short range.
      fc.m_iCondition = CShort(iMatch)
      fc.m_sValue = sFindString

      Return fc
   End Function

   ''' <summary>
   ''' Collects every object of the set through an iterator bound to the named hierarchy's tree, in
   ''' the order GetFirst and GetNext return them.
   ''' </summary>
   Private Shared Function ScanObjectSet(ByVal dbtr As DBTreeRun, _
                                         ByVal hos As HObjSet, _
                                         ByVal sHierName As String) As ArrayList

      Dim ho As HObject ' HObject
      Dim hosi As ObjSetIter = New ObjSetIter()
      Dim foundObjects As New ArrayList()

      With foundObjects
         ' An empty set returns at once, without initialising the iterator.
         If hos.GetCount() = 0 Then
            Return foundObjects
         End If

         hosi.Init(hos)
         hosi.SetDBTree(dbtr.GetDBTree(sHierName))
         ho = hosi.GetFirst()
         Do While Not ho Is Nothing
            .Add(ho)
            ho = hosi.GetNext()
         Loop

      End With

      Return foundObjects
   End Function


   ''' <summary>
   ''' Navigates tree, tree definition, class and foreign key definition without Nothing checks, and
   ''' returns the name of the first foreign key field.
   ''' </summary>
   Public Function GetForeignKeyFieldName(ByVal hierarchyName As String, ByVal className As String) As String

      Dim kd As KeyDef = _
      m_HDBase.GetDBTreeRun().GetDBTree(hierarchyName) _
      .GetTreeDef().GetAllClasses().Item(className).GetForeignKeyDef()

      Return kd.Item(1).GetName()
   End Function

   ''' <summary>
   ''' Exports configuration XML through the connector with mask 31, using new, empty type and tree
   ''' objects as arguments; HierarchiesXml makes the same call with mask 16.
   ''' </summary>
   Public Function ConfigurationXml() As Xml.XmlElement

      Dim xd As New DOMDocument30Class()
      Dim oType As New ObjType()
      Dim oTree As New TreeDef()
      Dim lMask As Integer = 31
      Dim e As IXMLDOMElement = m_Conn.ExportCfgXML(m_HDBase, xd, oType, oTree, lMask)

      Return Base.Misc.ConvertMSXmlToNet(e)
   End Function

   Public Function HierarchiesXml() As Xml.XmlElement

      Dim xd As New DOMDocument30Class()
      Dim oType As New ObjType()
      Dim oTree As New TreeDef()
      Dim lMask As Integer = 16
      Dim e As IXMLDOMElement = m_Conn.ExportCfgXML(m_HDBase, xd, oType, oTree, lMask)

      Return Base.Misc.ConvertMSXmlToNet(e)
   End Function

   ' Function calls
   Private Shared Sub TslRegister()
      ' Called before BTL_Register and the database open; TslUnregister undoes these three calls
      ' in reverse order.
      NativeMethods.BRA_Register(IntPtr.Zero)
      NativeMethods.CDC_Register(IntPtr.Zero)
      NativeMethods.VDB_Register(IntPtr.Zero)
   End Sub

   Private Shared Sub TslUnregister()
      NativeMethods.VDB_UnRegister(IntPtr.Zero)
      NativeMethods.CDC_UnRegister(IntPtr.Zero)
      NativeMethods.BRA_UnRegister(IntPtr.Zero)
   End Sub

   ' Member variables
   Private m_HDBase As HDocBase.Base
   ''' <summary>
   ''' Created at the end of InitHDComponents and set to Nothing first on shutdown; every export,
   ''' import and configuration call goes through it.
   ''' </summary>
   Private m_Conn As Connector
   ''' <summary>
   ''' Set by Export and by the element-based ExportExtended overload; the other overload reads
   ''' whichever input was stored last.
   ''' </summary>
   Private m_hoInputXML As HobjectXml
   Private m_sIniFile As String
   Private m_sUser As String
   ''' <summary>
   ''' A non-Nothing value shows that the database was opened, which decides whether CloseDB runs
   ''' during shutdown.
   ''' </summary>
   Private m_DBMain As DBA
   Private m_Node As Base.ProcessingNode
   ''' <summary>
   ''' Set only by Export and read by GetHobject to choose the start type and key value.
   ''' </summary>
   Private m_ExportRootObj As ObjectInfo

   ''' <summary>
   ''' The enum names are passed through ToString as the message IDs "miActionStart" and
   ''' "miActionEnd"; the private constructor keeps the class from being instantiated.
   ''' </summary>
   Private Class MsgIds
      Private Sub New()
      End Sub

      Public Enum Id
         miActionStart
         miActionEnd
      End Enum

   End Class


#Region " IDisposable Support "

   ''' <summary>
   ''' Set after the first Dispose call, so later calls skip the shutdown sequence.
   ''' </summary>
   Private disposedValue As Boolean = False        ' To detect redundant calls

   ' IDisposable
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' The disposing flag is not consulted; shutdown runs the same way in both cases.
      If Not Me.disposedValue Then
         UninitializeHDComponents()
      End If
      Me.disposedValue = True
   End Sub

#Region " IDisposable Support "
   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      ' Tells the runtime not to finalise this object once it has been disposed.
      GC.SuppressFinalize(Me)
   End Sub
#End Region

#End Region

End Class
