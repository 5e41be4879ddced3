' Manages the spot geometry of the single logical document in an import. It locates the hierarchy,
' link and LogDocs sections of the input XML. It loads that document's SVG spots into a native
' drawing through an MSXML copy, then writes validated or reloaded geometry back into the
' System.Xml tree and renumbers the spot ids held in the links. InitData must run first.
' ReadSpotsFromLogicalDocument then prepares the MSXML copy and the empty PhysDoc clone that
' ValidateSpots, the Spots getter and LoadSpotsToLogDoc export into, before WriteSpotsToLogDoc
' swaps that clone in. Findings from validation, link checks and comparison with another instance
' go to the parent's log or to a results list, and SetFilters keeps a per-object Geometry code
' that sums them up.
Imports System.Xml
Imports Torvirio.Lanmelix.Base
Imports TSLVDB
Imports MSXML2

Public Class Spots
    ''' <summary>
    ''' Name of the object attribute that carries an object's XML id; copied from the parent in the
    ''' constructor and used in the XML-id lookups below.
    ''' </summary>
    Private m_sXMLIDName As String
    Private m_Parent As ValidateNode
    Private m_Log As ILogWriter = New NullLog
    Private m_xeData As System.Xml.XmlElement
    Private m_xeHierarchy As System.Xml.XmlElement
    Private m_xeSpotObjLinks As System.Xml.XmlElement
    Private m_xeObjDocLinks As System.Xml.XmlElement
    Private m_xeLogDocs As System.Xml.XmlElement
    ''' <summary>
    ''' The one LogDoc whose PhysDoc holds SVG groups, and its ID attribute; Nothing and empty when
    ''' the input has none.
    ''' </summary>
    Private m_xeLogDoc As System.Xml.XmlElement
    Private m_sLogDocID As String
    ''' <summary>
    ''' PhysDoc and Spots of m_xeLogDoc in the System.Xml tree; m_xeInpSpots is re-pointed to the
    ''' replacement Spots after each write-back.
    ''' </summary>
    Private m_xePhysDoc As System.Xml.XmlElement
    Private m_xeInpSpots As System.Xml.XmlElement
    ''' <summary>
    ''' MSXML copy of the log document used for the native drawing calls; m_xe2PhysDoc is its
    ''' PhysDoc, and m_xe2TempDoc is a childless clone of it that ExportSVG fills and
    ''' WriteSpotsToLogDoc swaps in.
    ''' </summary>
    Private m_xd2LogDoc As DOMDocument30
    Private m_xe2LogDoc As IXMLDOMElement
    Private m_xe2PhysDoc As IXMLDOMElement
    Private m_xe2TempDoc As IXMLDOMElement
    Private m_DrwSpots As IDrawing
    ''' <summary>
    ''' Error drawing and its MSXML Errors root, rebuilt by each ValidateSpots; ReportValidation
    ''' reads the svg:desc entries exported into it.
    ''' </summary>
    Private m_xd2Errors As DOMDocument30
    Private m_xe2Errors As IXMLDOMElement
    Private m_DrwErrors As IDrawing
    ''' <summary>
    ''' SVG error text from the last failed read or validation; callers log it and then clear it,
    ''' and an empty value means there is nothing to report.
    ''' </summary>
    Private m_sMsgErr As String

    ''' <summary>
    ''' Binds the svg prefix for the System.Xml SVG queries; built in InitData from the input's name
    ''' table.
    ''' </summary>
    Private m_nsmgr As XmlNamespaceManager

    Public Property NamespaceManager() As XmlNamespaceManager
        Get
            Return Me.m_nsmgr
        End Get
        Set(ByVal Value As XmlNamespaceManager)

            Me.m_nsmgr = Value

        End Set
    End Property

    ''' <summary>
    ''' Takes only the parent, its logger and the XML-id name; InitData must still be called before
    ''' any member that reads the input.
    ''' </summary>
    Public Sub New(ByVal parent As ValidateNode)
        m_Parent = parent
        InitLogger(parent.Logger)
        m_xeData = Nothing
        m_sXMLIDName = m_Parent.XmlIdName
    End Sub

    Public Property Parent() As ValidateNode
        Get
            Return m_Parent
        End Get
        Set(ByVal Value As ValidateNode)
            m_Parent = Value
        End Set
    End Property

    Public ReadOnly Property LogDoc() As System.Xml.XmlElement
        Get
            Return m_xeLogDoc
        End Get
    End Property

    Public Sub InitLogger(ByVal logObject As ILogWriter)
        m_Log = logObject
    End Sub

    Public Sub InitData(ByVal xmlData As XmlElement)
        m_xeData = xmlData
        ' All section XPaths below start with a slash, so they are evaluated from the document
        ' root of xmlData rather than from xmlData itself.
        Me.NamespaceManager = New XmlNamespaceManager(m_xeData.OwnerDocument.NameTable)
        Me.NamespaceManager.AddNamespace("svg", "http://www.w3.org/2000/svg")

        ' Each missing required section raises its own error, 301 to 304 above vbObjectError, so
        ' callers can tell which part of the input is absent.
        m_xeHierarchy = DirectCast(m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Hierarchies/Hierarchy"), System.Xml.XmlElement)
        If m_xeHierarchy Is Nothing Then
            Err.Raise(vbObjectError + 301, "TFMOValidateNode", "Invalid input data - no Hierarchy node found.")
        End If
        m_xeObjDocLinks = DirectCast(m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Links/ObjDocLinks"), System.Xml.XmlElement)
        If m_xeObjDocLinks Is Nothing Then
            Err.Raise(vbObjectError + 302, "TFMOValidateNode", "Invalid input data - no ObjDocLinks node found.")
        End If
        m_xeSpotObjLinks = DirectCast(m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Links/SpotObjLinks"), System.Xml.XmlElement)
        If m_xeSpotObjLinks Is Nothing Then
            Err.Raise(vbObjectError + 303, "TFMOValidateNode", "Invalid input data - no SpotObjLinks node found.")
        End If
        m_xeLogDocs = DirectCast(m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs"), System.Xml.XmlElement)
        If m_xeLogDocs Is Nothing Then
            Err.Raise(vbObjectError + 304, "TFMOValidateNode", "Invalid input data - no LogDocs node found.")
        End If
        ' Only LogDocs whose PhysDoc/Spots holds an svg:svg with at least one svg:g count. Zero
        ' leaves the instance without a log document, exactly one is taken, and two or more raise
        ' error 305.
        Dim xnlPhyDocs As System.Xml.XmlNodeList = m_xeLogDocs.SelectNodes("LogDoc[PhysDoc/Spots/svg:svg/svg:g]", Me.NamespaceManager)
        Select Case xnlPhyDocs.Count
            Case 0
                m_xeLogDoc = Nothing
                m_sLogDocID = ""
            Case 1
                m_xeLogDoc = DirectCast(xnlPhyDocs.Item(0), XmlElement)
                m_sLogDocID = m_xeLogDoc.GetAttribute("ID")
            Case Else
                Err.Raise(vbObjectError + 305, "TFMOValidateNode", "Importing more than one logical document in sigle import is not supported.")
        End Select
        ' Clears the cached drawings and documents, so the Spots getter reads the newly set data
        ' instead of returning a drawing built from earlier data.
        m_sMsgErr = ""
        m_DrwSpots = Nothing
        m_xd2LogDoc = Nothing
        m_DrwErrors = Nothing
        m_xd2Errors = Nothing
    End Sub

    <CLSCompliant(False)> _
    Public Property Spots() As Drawing
        Get
            ' Loads lazily. The first get with a log document reads the SVG, exports it back and
            ' writes it into the XML. The read assigns m_DrwSpots even when it fails, so later
            ' gets return that drawing without retrying. An error is logged only when message text
            ' is pending.
            If m_xeLogDoc IsNot Nothing AndAlso m_DrwSpots Is Nothing Then
                If ReadSpotsFromLogicalDocument() AndAlso m_DrwSpots.ExportSVG(m_xe2TempDoc) Then
                    WriteSpotsToLogDoc()
                ElseIf m_sMsgErr.Length > 0 Then
                    m_Log.Write(m_Parent.NodeName, ILogWriter.MessageType.ErrorMessage, MessageId.SvgFormatError.ToString, m_sMsgErr)
                    m_sMsgErr = ""
                End If
            End If
            Return DirectCast(m_DrwSpots, TSLVDB.Drawing)
        End Get
        Set(ByVal value As Drawing)
            m_DrwSpots = value
        End Set
    End Property

    Public Function ReadSpotsFromLogicalDocument() As Boolean
        Dim blnReadOK As Boolean

        ' PhysDoc and Spots are taken as present, since InitData picks only a LogDoc whose
        ' PhysDoc/Spots path exists.
        m_xePhysDoc = DirectCast(m_xeLogDoc.SelectSingleNode("PhysDoc"), XmlElement)
        m_xeInpSpots = DirectCast(m_xePhysDoc.SelectSingleNode("Spots"), XmlElement)
        Dim sSpotsUnits As String = m_xeInpSpots.GetAttribute("Units")

        ' The native drawing works on MSXML nodes, so the log document is reparsed from its outer
        ' XML into a separate DOMDocument30. Edits there do not reach m_xeLogDoc until
        ' WriteSpotsToLogDoc copies them back.
        m_xd2LogDoc = New DOMDocument30Class
        m_xd2LogDoc.loadXML(m_xeLogDoc.OuterXml)
        m_xe2LogDoc = m_xd2LogDoc.documentElement

        m_xe2PhysDoc = DirectCast(m_xe2LogDoc.selectSingleNode("PhysDoc"), IXMLDOMElement)
        ' The shallow clone keeps the PhysDoc attributes but no children. That gives ExportSVG an
        ' empty target, which later replaces the original PhysDoc in the copy.
        m_xe2TempDoc = DirectCast(m_xe2PhysDoc.cloneNode(deep:=False), IXMLDOMElement)

        m_DrwSpots = New Drawing
        m_DrwSpots.Create("Spots")

        ' Without a Units attribute the drawing's Units is not set here.
        If sSpotsUnits <> "" Then
            m_DrwSpots.Units = CShort(GetUnitsCode(sSpotsUnits))
        End If

        ' The first child of Spots is taken as the SVG root. GetIdTable runs only if loading
        ' succeeded, and its result is coerced to Boolean.
        blnReadOK = m_DrwSpots.LoadSVG(m_xe2PhysDoc.selectSingleNode("Spots").firstChild) AndAlso _
                    CBool(m_DrwSpots.GetIdTable(m_xe2LogDoc))

        If blnReadOK Then
            m_sMsgErr = ""
        Else
            m_sMsgErr = m_DrwSpots.GetSVGErrorDescription
        End If
        ReadSpotsFromLogicalDocument = blnReadOK
    End Function

    ''' <summary>
    ''' Needs ReadSpotsFromLogicalDocument and an ExportSVG into m_xe2TempDoc first. The
    ''' replaceChild detaches m_xe2PhysDoc from the copy, so each call needs a new read before it.
    ''' </summary>
    Public Sub WriteSpotsToLogDoc()
        Dim sVdbId As String
        Dim xeSpot As System.Xml.XmlElement
        Dim xeIdItem As System.Xml.XmlElement
        Dim xdQueryDoc As System.Xml.XmlDocument
        Dim xeNewSpots As System.Xml.XmlElement
        Dim xnlGroups As System.Xml.XmlNodeList
        Dim xeGroup As System.Xml.XmlElement
        Dim xnlLinks As System.Xml.XmlNodeList

        m_xe2LogDoc.replaceChild(m_xe2TempDoc, m_xe2PhysDoc)

        ' Reparsing the MSXML text into System.Xml lets the new Spots be imported into the input
        ' document and lets the IdItem entries be queried.
        xdQueryDoc = New XmlDocument
        xdQueryDoc.LoadXml(m_xe2LogDoc.xml)
        'query instead node enable contained nodes to be accessible
        xeNewSpots = DirectCast(m_xeLogDoc.OwnerDocument.ImportNode(xdQueryDoc.SelectSingleNode("//Spots"), True), System.Xml.XmlElement)

        ' Second-level groups with a non-empty id are the spots. A leading "vdb" is stripped, so
        ' for example id "vdb42" becomes "42", the form matched against SpotID values elsewhere in
        ' this class.
        xnlGroups = xeNewSpots.SelectNodes("svg:svg/svg:g/svg:g[@id!='']", Me.NamespaceManager)
        For Each xeGroup In xnlGroups
            sVdbId = xeGroup.GetAttribute("id")
            If sVdbId.StartsWith("vdb", StringComparison.CurrentCulture) Then
                xeGroup.SetAttribute("id", sVdbId.Substring(3))
            End If
        Next
        ' The input Spots is swapped for the imported one and m_xeInpSpots is re-pointed, since
        ' the old reference now points at a detached node.
        m_xePhysDoc.ReplaceChild(xeNewSpots, m_xeInpSpots)
        m_xeInpSpots = DirectCast(m_xePhysDoc.SelectSingleNode("Spots"), XmlElement)

        ' Each link Spot whose SpotID equals an IdItem oldItem takes that item's newItem; SpotIDs
        ' with no entry keep their value. For example, SpotID 7 with oldItem 7 and newItem 12
        ' becomes 12.
        xnlLinks = m_xeSpotObjLinks.SelectNodes("Link/Spot")
        For Each xeSpot In xnlLinks
            xeIdItem = DirectCast(xdQueryDoc.SelectSingleNode("//IdItem[@oldItem='" & xeSpot.GetAttribute("SpotID") & "']"), XmlElement)
            If xeIdItem IsNot Nothing Then
                sVdbId = xeIdItem.GetAttribute("newItem")
                xeSpot.SetAttribute("SpotID", sVdbId)
            End If
        Next
        xdQueryDoc = Nothing
    End Sub

    ''' <summary>
    ''' Finds the object whose XML-id attribute equals xmlId; the leading // makes the search cover
    ''' the whole document, not only the hierarchy. Returns Nothing when no object matches.
    ''' Otherwise it returns the Spot elements of the links matched by the key predicate built from
    ''' the object and the parent's output class infos, which may be an empty list.
    ''' </summary>
    Public Function GetSpotsInLinksForXmlId(ByVal xmlId As String) As System.Xml.XmlNodeList
        Dim xeHObject As XmlElement
        Dim sXPath As String
        xeHObject = DirectCast(m_xeHierarchy.SelectSingleNode("//HObject[ObjectAttr/@Name='" & m_sXMLIDName & "' and ObjectAttr/@Value='" & xmlId & "']"), XmlElement)
        If xeHObject Is Nothing Then
            Return Nothing
        End If
        sXPath = CreateDBObjectXPathByKey(xeHObject, m_Parent.OutputClassInfos())
        Return m_xeSpotObjLinks.SelectNodes("Link[" & sXPath & "]/Spot")
    End Function

    ''' <summary>
    ''' Saves the drawing next to the attachment, so for an AttachFrom of "plan.dwg" the target is
    ''' "plan.TVD". The save is tried only when there is a log document, the attachment file exists
    ''' and the spots read without error. The reply always carries both paths, empty where not
    ''' reached, and the outcome.
    ''' </summary>
    Public Function SaveSpotsFromLogicalDocument() As SaveSpotsFromLogicalDocumentReplyData
        Dim xeFrom As XmlElement, blnSaveOK As Boolean = False
        Dim sAttachFrom As String = String.Empty, sAttachTo As String = String.Empty
        If m_xeLogDoc IsNot Nothing Then
            xeFrom = DirectCast(m_xeLogDoc.SelectSingleNode("PhysDoc"), XmlElement)
            sAttachFrom = xeFrom.GetAttribute("AttachFrom")
            If System.IO.File.Exists(sAttachFrom) Then
                sAttachTo = System.IO.Path.ChangeExtension(sAttachFrom, ".TVD")
                If ReadSpotsFromLogicalDocument() Then
                    blnSaveOK = m_DrwSpots.Save(sAttachTo)
                End If
            End If
        End If
        Return New SaveSpotsFromLogicalDocumentReplyData(sAttachFrom, sAttachTo, blnSaveOK)
    End Function

    ''' <summary>
    ''' Loads the .TVD file next to AttachFrom, exports it into m_xe2TempDoc and writes it into the
    ''' XML, then drops links to spots no longer present. It relies on m_xe2TempDoc and the MSXML
    ''' copy from an earlier ReadSpotsFromLogicalDocument on this instance. It replaces m_DrwSpots
    ''' even when the load fails.
    ''' </summary>
    Public Function LoadSpotsToLogDoc() As Boolean
        Dim xeFrom As XmlElement, blnLoadOK As Boolean = False
        Dim sAttachFrom As String, sAttachTo As String
        If m_xeLogDoc IsNot Nothing Then
            xeFrom = DirectCast(m_xeLogDoc.SelectSingleNode("PhysDoc"), XmlElement)
            sAttachFrom = xeFrom.GetAttribute("AttachFrom")
            sAttachTo = System.IO.Path.ChangeExtension(sAttachFrom, ".TVD")
            m_DrwSpots = New Drawing
            If m_DrwSpots.Load(sAttachTo) Then
                blnLoadOK = m_DrwSpots.ExportSVG(m_xe2TempDoc)
            End If
            If blnLoadOK Then
                WriteSpotsToLogDoc()
                RemoveOrphanedLinks()
            End If
        End If
        LoadSpotsToLogDoc = blnLoadOK
    End Function

    ''' <summary>
    ''' A link survives only if a second-level group in the current Spots has an id equal to its
    ''' SpotID; otherwise the whole Link, the Spot's parent, is removed. Run it after
    ''' WriteSpotsToLogDoc, so that ids have been stripped and remapped.
    ''' </summary>
    Public Sub RemoveOrphanedLinks()
        Dim xnlSpots As System.Xml.XmlNodeList, xeSpot As System.Xml.XmlElement
        Dim xeGroup As XmlElement, sVDBId As String

        xnlSpots = m_xeSpotObjLinks.SelectNodes("Link/Spot")
        ' A copy of the list: removing links while the XPath list is read can end it early.
        For Each xeSpot In xnlSpots.Cast(Of XmlElement).ToList()
            sVDBId = xeSpot.GetAttribute("SpotID")
            xeGroup = DirectCast(m_xeInpSpots.SelectSingleNode("svg:svg/svg:g/svg:g[@id='" & sVDBId & "']", Me.NamespaceManager), XmlElement)
            If xeGroup Is Nothing Then
                xeSpot.ParentNode.ParentNode.RemoveChild(xeSpot.ParentNode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only elements 1 to 3 of errorsToConsider reach the native validation; element 0 is not read,
    ''' so the array needs at least four entries. AndAlso stops at the first failing step:
    ''' validation, export of the error drawing into a fresh Errors document, then export of the
    ''' corrected spots into m_xe2TempDoc. Needs m_DrwSpots and m_xe2TempDoc from a prior read.
    ''' </summary>
    Public Function ValidateSpots(ByVal errorsToConsider() As Long) As Boolean
        Dim blnValidateOK As Boolean

        m_DrwErrors = New Drawing
        m_xd2Errors = New DOMDocument30Class
        m_xe2Errors = m_xd2Errors.createElement("Errors")
        m_xd2Errors.appendChild(m_xe2Errors)

        blnValidateOK = m_DrwSpots.ValidateAndApply(CInt(errorsToConsider(1)), _
                                                    CInt(errorsToConsider(2)), _
                                                    CInt(errorsToConsider(3)), _
                                                    m_DrwErrors) AndAlso _
                        m_DrwErrors.ExportSVG(m_xe2Errors) AndAlso _
                        m_DrwSpots.ExportSVG(m_xe2TempDoc)
        If Not blnValidateOK Then
            m_sMsgErr = m_DrwSpots.GetSVGErrorDescription
        End If
        Return blnValidateOK
    End Function

    ''' <summary>
    ''' Runs the read, then ValidateSpots inside native registration, then the write-back.
    ''' ReportValidation runs before RemoveOrphanedLinks, so links of spots that validation removed
    ''' can still name their object in the messages.
    ''' </summary>
    Friend Sub ValidateLogicalDocument(ByVal errorsToConsider() As Long, _
                        ByVal xmlProblems As XmlElement, _
                        ByVal xmlSolutions As XmlElement, _
                        ByVal profile As String)
        Dim blnValidateOK As Boolean
        blnValidateOK = ReadSpotsFromLogicalDocument()
        If blnValidateOK Then
            Dim lngHInstance As Long
            ' The profile names the ini file for the native library. The module handle of this
            ' assembly is registered before validation and unregistered right after it.
            NativeMethods.BTL_SetIniFileName(profile)
            lngHInstance = System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)).ToInt32()
            NativeMethods.VDB_Register(CInt(lngHInstance))
            blnValidateOK = Me.ValidateSpots(errorsToConsider)
            NativeMethods.VDB_UnRegister(CInt(lngHInstance))
        End If
        ' A failure in either the read or the validation lands in the ElseIf, which logs the
        ' pending SVG error and clears it.
        If blnValidateOK Then
            WriteSpotsToLogDoc()
            ReportValidation(xmlProblems, xmlSolutions)
            RemoveOrphanedLinks()
        ElseIf m_sMsgErr.Length > 0 Then
            m_Log.Write(m_Parent.NodeName, ILogWriter.MessageType.ErrorMessage, MessageId.SvgFormatError.ToString, m_sMsgErr)
            m_sMsgErr = ""
        End If
    End Sub


    ''' <summary>
    ''' Turns each svg:desc in the exported error drawing into one warning. Source gives the spot
    ''' id, while Problem and Solution give raw values that are turned into names through
    ''' xmlProblems and xmlSolutions. The spot's link and object, if any, supply the item type and
    ''' the keys added to the message data.
    ''' </summary>
    Public Sub ReportValidation(ByVal xmlProblems As XmlElement, ByVal xmlSolutions As XmlElement)
        Dim cFirstLetter As Char
        Dim vdbProblemsDictionary As IDictionary
        Dim lintPos1 As Integer, lintPos2 As Integer, lintIndex As Integer
        Dim sMsg As String, sProblemData As String
        Dim sAttr As String, sAttrValue As String, sHobjAttrVal As String
        Dim xeS As XmlElement, xeHobject As XmlElement, xeSpotObjLink As XmlElement, xeObjectAttr As XmlElement
        Dim xnXmlIdValue As XmlNode
        Dim xeSvg As XmlElement, xeG As XmlElement
        Const sCapitals As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim acCapitals() As Char = sCapitals.ToCharArray()
        Dim xnlDesc As IXMLDOMNodeList, xeIntData As IXMLDOMElement
        Dim xeDesc As IXMLDOMElement
        Dim sItem As String, sProblem As String, sSolution As String, sVdbSpotId As String
        Dim sGroup As String
        Dim sTmpPolText As String

        ' The path begins with a slash, so it is resolved from the document root and the first
        ' matching svg root is taken.
        xeSvg = DirectCast(m_xeLogDoc.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc/Spots/svg:svg", Me.NamespaceManager), XmlElement)
        ' nextNode walks the MSXML list in order; the index only counts the iterations.
        xnlDesc = m_xe2Errors.selectNodes("//svg:desc")
        For lintIndex = 0 To xnlDesc.length - 1
            xeDesc = DirectCast(xnlDesc.nextNode, IXMLDOMElement)
            xeIntData = DirectCast(xeDesc.selectSingleNode("vdb:intdata[@vdb:datakey='Source']"), IXMLDOMElement)
            sVdbSpotId = CStr(xeIntData.getAttribute("vdb:datavalue"))
            vdbProblemsDictionary = New Hashtable

            xeHobject = Nothing
            ' Only links for this log document are considered. A spot without such a link is
            ' reported as an Unknown item with no object keys.
            xeSpotObjLink = DirectCast(m_xeSpotObjLinks.SelectSingleNode("Link[Spot/@LogDocID='" & m_sLogDocID & "' and Spot/@SpotID='" & sVdbSpotId & "']/DBObject"), XmlElement)
            If xeSpotObjLink IsNot Nothing Then
                xeObjectAttr = DirectCast(xeSpotObjLink.SelectSingleNode("ObjectAttr"), XmlElement)
                sAttr = xeObjectAttr.GetAttribute("Name")
                sAttrValue = xeObjectAttr.GetAttribute("Value")
                ' The object is found anywhere in the input by the link's attribute name and
                ' value. Its XML id, when present, is added under the XML-id attribute name.
                xeHobject = DirectCast(m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & sAttr & "' and ObjectAttr/@Value=" & Quote4XmlSelect(sAttrValue) & "]"), XmlElement)

                vdbProblemsDictionary.Add(sAttr, sAttrValue)
                sItem = xeSpotObjLink.GetAttribute("Type")

                xnXmlIdValue = xeHobject.SelectSingleNode("ObjectAttr[@Name='" & m_sXMLIDName & "']/@Value")
                If xnXmlIdValue IsNot Nothing Then
                    sHobjAttrVal = xnXmlIdValue.Value
                    vdbProblemsDictionary.Add(m_sXMLIDName, sHobjAttrVal)
                End If

            Else
                sItem = "Unknown"
            End If

            ' The spot's layer is the title of the group holding it. When the spot is not in the
            ' written SVG, the message leaves the layer out.
            xeG = DirectCast(xeSvg.SelectSingleNode("svg:g/svg:g[@id='" & sVdbSpotId & "']", Me.NamespaceManager), XmlElement)
            If xeG IsNot Nothing Then
                xeS = DirectCast(xeG.ParentNode, XmlElement)
                vdbProblemsDictionary.Add("SpotID", sVdbSpotId)
                sGroup = xeS.GetAttribute("title")
                vdbProblemsDictionary.Add("Layer", sGroup)

                If xeSpotObjLink IsNot Nothing Then
                    sMsg = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Object on {0} layer has spot with", sGroup)
                Else
                    sMsg = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Spot on {0} layer with no object has", sGroup)
                End If


            Else
                If xeSpotObjLink IsNot Nothing Then
                    sMsg = "Object has spot with"
                Else
                    sMsg = "Spot with no object has"
                End If
            End If

            xeIntData = DirectCast(xeDesc.selectSingleNode("vdb:intdata[@vdb:datakey='Problem']"), IXMLDOMElement)
            sProblem = CStr(xeIntData.getAttribute("vdb:datavalue"))
            ' The lookup tables must hold an entry for each value the validation emits; the Name
            ' found replaces the raw value.
            sProblem = DirectCast(xmlProblems.SelectSingleNode("Problem[@Value=" & Quote4XmlSelect(sProblem) & "]"), XmlElement).GetAttribute("Name")
            vdbProblemsDictionary.Add("Problem", sProblem)

            xeIntData = DirectCast(xeDesc.selectSingleNode("vdb:intdata[@vdb:datakey='Solution']"), IXMLDOMElement)
            sSolution = CStr(xeIntData.getAttribute("vdb:datavalue"))
            sSolution = DirectCast(xmlSolutions.SelectSingleNode("Solution[@Value=" & Quote4XmlSelect(sSolution) & "]"), XmlElement).GetAttribute("Name")

            ' The solution name decides the Geometry code SetFilters writes. xeHobject is Nothing
            ' for spots without a link, and SetFilters then returns at once.
            SetFilters(xeHobject, sSolution)

            vdbProblemsDictionary.Add("Solution", sSolution)

            ' Splits the camel-case problem name into lower-case words at each capital after the
            ' first character. For a name such as SelfIntersectingPolygon, the capitals at 4 and
            ' 16 cut off Self and Intersecting, giving " self intersecting". The last piece adds
            ' polygon, the leading space is dropped and the result is quoted as 'self intersecting
            ' polygon'.
            lintPos1 = 1
            lintPos2 = 0
            sTmpPolText = ""
            While lintPos1 > 0
                lintPos1 = sProblem.IndexOfAny(acCapitals, lintPos1)
                If lintPos1 > 0 Then
                    sProblemData = sProblem.Substring(lintPos2, lintPos1 - lintPos2)
                    cFirstLetter = Char.ToLower(sProblemData.Chars(0), Globalization.CultureInfo.CurrentCulture)
                    sProblemData = sProblemData.Remove(0, 1)
                    sProblemData = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0}{1}", cFirstLetter, sProblemData)
                    lintPos2 = lintPos1
                    sTmpPolText = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} {1}", sTmpPolText, sProblemData)
                    lintPos1 = lintPos1 + 1
                Else
                    sProblemData = sProblem.Substring(lintPos2)
                    cFirstLetter = Char.ToLower(sProblemData.Chars(0), Globalization.CultureInfo.CurrentCulture)
                    sProblemData = sProblemData.Remove(0, 1)
                    sTmpPolText = sTmpPolText.Remove(0, 1)
                    sTmpPolText = String.Format(Globalization.CultureInfo.CurrentCulture, "'{0} {1}{2}'", sTmpPolText, cFirstLetter, sProblemData)
                End If
            End While

            ' For example: Object on Walls layer has spot with 'self intersecting polygon'
            ' geometry problem.
            sMsg = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} {1} geometry problem.", sMsg, sTmpPolText)
            m_Log.Write(Me.m_Parent.NodeName, _
                      ILogWriter.MessageType.WarningMessage, _
                      MessageId.GeometryProblem.ToString, _
                      sMsg, _
                      sItem, _
                      vdbProblemsDictionary)
        Next
    End Sub

    ''' <summary>
    ''' Reports objects whose spots do not cover every standard layer. For each object that has the
    ''' attribute named in the first link's ObjectAttr, the links on this log document with the same
    ''' class and value are counted against the number of StdLayer entries. With three standard
    ''' layers, two links give IncompleteSpots, none gives MissedSpots, and three or more give
    ''' nothing.
    ''' </summary>
    Public Sub ProcessIncompleteRepresentation(ByVal action As String, ByVal xmlStandardLayers As XmlElement)
        Dim vdbProblemsDictionary As IDictionary, lmidErr As MessageId
        Dim sSpotId As String = ""
        Dim sMsg As String, sAppliedSolution As String, sGroup As String
        Const sMsgReported As String = "Object has incomplete spot representation."
        Const sMsgMissing As String = "Object has no spot representation at all."
        Dim sClassName As String, sClassIdVal As String, sClassSpot As String
        Dim xeHObject As XmlElement, xnlHobject As XmlNodeList, xnlLink As XmlNodeList, xeLink As XmlElement
        Dim xeObjAttrId As XmlElement, xnID As XmlNode
        Dim xeLinkSpot As XmlElement, xeSpot As XmlElement
        Dim xeG As XmlElement, xeS As XmlElement
        Dim sVDB2HDOCAttrMap As String
        Dim lintLayersCount As Integer

        xnlHobject = m_xeHierarchy.SelectNodes("//HObject")
        xeObjAttrId = DirectCast(m_xeSpotObjLinks.SelectSingleNode("Link/DBObject/ObjectAttr"), XmlElement)
        ' With no links at all there is no attribute name to match objects by, so nothing is
        ' reported.
        If xeObjAttrId Is Nothing Then Exit Sub

        sVDB2HDOCAttrMap = xeObjAttrId.GetAttribute("Name")

        Dim xnlStdLogLayer As XmlNodeList = xmlStandardLayers.SelectNodes("StdLayer")
        lintLayersCount = xnlStdLogLayer.Count

        ' Needs a log document; spots are found as second-level groups under its svg root.
        xeG = DirectCast(m_xeLogDoc.SelectSingleNode("PhysDoc/Spots/svg:svg", Me.NamespaceManager), XmlElement)
        For Each xeHObject In xnlHobject
            sClassName = xeHObject.GetAttribute("Class")
            xeObjAttrId = DirectCast(xeHObject.SelectSingleNode("ObjectAttr[@Name='" & sVDB2HDOCAttrMap & "']"), XmlElement)
            xnID = xeHObject.SelectSingleNode("ObjectAttr[@Name='" & m_sXMLIDName & "']/@Value")

            If xeObjAttrId IsNot Nothing Then
                sClassIdVal = xeObjAttrId.GetAttribute("Value")
                xnlLink = m_xeSpotObjLinks.SelectNodes("Link[Spot/@LogDocID='" & m_sLogDocID & "' and DBObject/@Type='" & sClassName & "' and DBObject/ObjectAttr/@Value=" & Quote4XmlSelect(sClassIdVal) & "]")
                If xnlLink.Count < lintLayersCount Then
                    If xnlLink.Count = 0 Then
                        sMsg = sMsgMissing
                        lmidErr = MessageId.MissedSpots
                    Else
                        sMsg = sMsgReported
                        lmidErr = MessageId.IncompleteSpots
                    End If
                    sAppliedSolution = "Reported"
                    vdbProblemsDictionary = New Hashtable

                    If xnID IsNot Nothing Then
                        vdbProblemsDictionary.Add(m_sXMLIDName, xnID.Value)
                    End If
                    vdbProblemsDictionary.Add(sVDB2HDOCAttrMap, sClassIdVal)

                    sClassSpot = ""
                    sGroup = ""
                    ' Each link of the object must point at a spot present in the SVG. With action
                    ' "Delete", the spot group, its link and the drawing element are removed; an
                    ' object with no links keeps the solution Reported. The data gets the last
                    ' spot id and the layer titles run together, so layers A and B give "AB".
                    For Each xeLink In xnlLink
                        xeLinkSpot = DirectCast(xeLink.SelectSingleNode("Spot"), XmlElement)
                        sSpotId = xeLinkSpot.GetAttribute("SpotID")
                        xeSpot = DirectCast(xeG.SelectSingleNode("svg:g/svg:g[@id='" & sSpotId & "']", Me.NamespaceManager), XmlElement)
                        xeS = DirectCast(xeSpot.ParentNode, XmlElement)
                        sClassSpot = sClassSpot & sSpotId
                        sGroup = sGroup & xeS.GetAttribute("title")

                        Select Case action
                            Case "Delete"
                                sAppliedSolution = "Deleted"
                                xeSpot.ParentNode.RemoveChild(xeSpot)
                                xeLink.ParentNode.RemoveChild(xeLink)
                                If m_DrwSpots IsNot Nothing Then
                                    m_DrwSpots.RemoveElement(CInt(sSpotId))
                                End If
                        End Select
                    Next
                    If sClassSpot.Length > 0 Then
                        vdbProblemsDictionary.Add("SpotID", sSpotId)
                        vdbProblemsDictionary.Add("Layer", sGroup)
                    End If
                    vdbProblemsDictionary.Add("Solution", sAppliedSolution)

                    SetFilters(xeHObject, sAppliedSolution)

                    m_Log.Write(Me.m_Parent.NodeName, _
                                          ILogWriter.MessageType.WarningMessage, _
                                          lmidErr.ToString(), _
                                          sMsg, _
                                          sClassName, _
                                          vdbProblemsDictionary)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reports each second-level SVG group whose id no link references, in any log document. The
    ''' action only sets the Solution text to Deleted or Reported; no spot is removed here.
    ''' </summary>
    Public Sub ProcessOrphanedSpots(ByVal action As String)
        Dim vdbProblemsDictionary As IDictionary
        Dim sMsg As String, sAppliedSolution As String
        Dim sSpotId As String, sClassSpot As String
        Dim xeG As XmlElement, xeLink As XmlElement, xeS As XmlElement

        Dim xeSvg As XmlElement = DirectCast(m_xeLogDoc.SelectSingleNode("PhysDoc/Spots/svg:svg", Me.NamespaceManager), XmlElement)

        Dim xnlS As XmlNodeList = xeSvg.SelectNodes("svg:g/svg:g", Me.NamespaceManager)

        Select Case action
            Case "Delete"
                sAppliedSolution = "Deleted"
            Case Else
                sAppliedSolution = "Reported"
        End Select

        For Each xeG In xnlS
            sSpotId = xeG.GetAttribute("id")
            xeLink = DirectCast(m_xeSpotObjLinks.SelectSingleNode("Link[Spot/@SpotID='" & sSpotId & "']"), XmlElement)
            If xeLink Is Nothing Then
                xeS = DirectCast(xeG.ParentNode, XmlElement)
                vdbProblemsDictionary = New Hashtable
                vdbProblemsDictionary.Add("SpotID", sSpotId)
                vdbProblemsDictionary.Add("Layer", xeS.GetAttribute("title"))
                vdbProblemsDictionary.Add("Solution", sAppliedSolution)

                sMsg = "Spot is not referenced from any object."
                sClassSpot = "Unknown"

                m_Log.Write(Me.m_Parent.NodeName, _
                                      ILogWriter.MessageType.WarningMessage, _
                                      MessageId.OrphanedSpots.ToString(), _
                                      sMsg, _
                                      sClassSpot, _
                                      vdbProblemsDictionary)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares this instance's spots with theOther's, matching objects by their XML id and spots
    ''' by the title of their layer. The first pass adds Chg entries for matched spots whose
    ''' geometry differs and Add entries for spots with no same-layer counterpart. The second pass
    ''' adds Del entries for theOther's spots that have no counterpart here. A missing element,
    ''' object or XML id ends the whole comparison, keeping the entries already added.
    ''' </summary>
    Public Sub Compare(ByVal theOther As Spots, ByVal results As ArrayList)
        Dim sSpotId1 As String = "", sSpotId2 As String = ""
        Dim xnlLink As XmlNodeList
        Dim xeLink1 As XmlElement, xeHObject As XmlElement, xeLink2 As XmlElement, xeOtherHObject As XmlElement
        Dim xnID As XmlNode
        Dim sLayer1 As String, sLayer2 As String, sClassName As String, sName As String, sValue As String, sIdVal As String
        Dim blnLayerFound As Boolean
        Dim vdbProblemsDictionary As IDictionary
        Dim xnlTestedLinks As XmlNodeList
        Dim xeTestedLink As XmlElement
        Dim xeSpotOther As TSLVDB.Element, xeSpotThis As TSLVDB.Element

        xnlLink = m_xeSpotObjLinks.SelectNodes("Link")
        For Each xeLink1 In xnlLink
            sSpotId1 = xeLink1.SelectSingleNode("Spot/@SpotID").InnerText
            ' Uses m_DrwSpots directly, so this instance's drawing must already be loaded, while
            ' theOther's drawing is loaded through its Spots property. SpotID must be numeric text
            ' for CInt.
            xeSpotThis = m_DrwSpots.FindElementById(CInt(sSpotId1), 0)
            If xeSpotThis Is Nothing Then
                Exit Sub
            End If
            ' The layer is the title of the first-level group that contains a group with this id.
            sLayer1 = m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc/Spots/svg:svg/svg:g[svg:g/@id='" & sSpotId1 & "']/@title", Me.NamespaceManager).Value
            sName = xeLink1.SelectSingleNode("DBObject/ObjectAttr/@Name").Value
            sValue = xeLink1.SelectSingleNode("DBObject/ObjectAttr/@Value").Value
            xeHObject = DirectCast(m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & sName & "' and ObjectAttr/@Value=" & Quote4XmlSelect(sValue) & "]"), XmlElement)
            If xeHObject Is Nothing Then
                Exit Sub
            End If

            xnID = xeHObject.SelectSingleNode("ObjectAttr[@Name='" & m_sXMLIDName & "']/@Value")

            If xnID Is Nothing Then
                Exit Sub
            Else
                sIdVal = xnID.InnerText
            End If
            xeOtherHObject = DirectCast(theOther.m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & m_sXMLIDName & "'and ObjectAttr/@Value='" & sIdVal & "']"), XmlElement)
            If xeOtherHObject Is Nothing Then
                Exit Sub
            End If
            sClassName = xeOtherHObject.GetAttribute("Class")

            ' Candidate links in theOther share this link's attribute name and value; the first
            ' one on a layer with the same title is taken.
            xnlTestedLinks = theOther.m_xeSpotObjLinks.SelectNodes("Link[DBObject/ObjectAttr/@Name='" & sName & "' and DBObject/ObjectAttr/@Value=" & Quote4XmlSelect(sValue) & "]")
            blnLayerFound = False
            For Each xeTestedLink In xnlTestedLinks
                sSpotId2 = xeTestedLink.SelectSingleNode("Spot/@SpotID").InnerText
                sLayer2 = theOther.m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc/Spots/svg:svg/svg:g[svg:g/@id='" & sSpotId2 & "']/@title", theOther.NamespaceManager).Value
                If sLayer1 = sLayer2 Then
                    blnLayerFound = True
                    Exit For
                End If
            Next
            If blnLayerFound Then
                ' sSpotId2 still holds the matching candidate's id, because the loop exits as soon
                ' as that candidate is found.
                xeSpotOther = theOther.Spots.FindElementById(CInt(sSpotId2), 0)
                If xeSpotOther Is Nothing Then
                    Exit Sub
                End If
                If Not CompareEntities(xeSpotThis, xeSpotOther) Then
                    vdbProblemsDictionary = New Hashtable
                    vdbProblemsDictionary.Add("Class", sClassName)
                    vdbProblemsDictionary.Add("ErrId", "Chg")
                    vdbProblemsDictionary.Add("SpotID", sSpotId1)
                    vdbProblemsDictionary.Add("Layer", sLayer1)
                    vdbProblemsDictionary.Add("Name", sName)
                    vdbProblemsDictionary.Add("Value", sValue)
                    vdbProblemsDictionary.Add(m_sXMLIDName, sIdVal)
                    results.Add(vdbProblemsDictionary)
                    SetFilters(xeHObject, "Changed")
                End If
            Else
                vdbProblemsDictionary = New Hashtable
                vdbProblemsDictionary.Add("Class", sClassName)
                vdbProblemsDictionary.Add("ErrId", "Add")
                vdbProblemsDictionary.Add("SpotID", sSpotId1)
                vdbProblemsDictionary.Add("Layer", sLayer1)
                vdbProblemsDictionary.Add("Name", sName)
                vdbProblemsDictionary.Add("Value", sValue)
                vdbProblemsDictionary.Add(m_sXMLIDName, sIdVal)
                results.Add(vdbProblemsDictionary)
                SetFilters(xeHObject, "Added")
            End If
        Next

        xnlLink = theOther.m_xeSpotObjLinks.SelectNodes("Link")
        For Each xeLink2 In xnlLink
            sSpotId2 = xeLink2.SelectSingleNode("Spot/@SpotID").InnerText
            sLayer2 = theOther.m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc/Spots/svg:svg/svg:g[svg:g/@id='" & sSpotId2 & "']/@title", theOther.NamespaceManager).Value
            sName = xeLink2.SelectSingleNode("DBObject/ObjectAttr/@Name").Value
            sValue = xeLink2.SelectSingleNode("DBObject/ObjectAttr/@Value").Value
            xeOtherHObject = DirectCast(theOther.m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & sName & "' and ObjectAttr/@Value=" & Quote4XmlSelect(sValue) & "]"), XmlElement)
            If xeOtherHObject Is Nothing Then
                Exit Sub
            End If
            xnID = xeOtherHObject.SelectSingleNode("ObjectAttr[@Name='" & m_sXMLIDName & "']/@Value")
            If xnID Is Nothing Then
                Exit Sub
            Else
                sIdVal = xnID.InnerText
            End If

            ' The second pass only checks that the object also exists here; the class and keys it
            ' reports come from theOther.
            xeHObject = DirectCast(m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & m_sXMLIDName & "'and ObjectAttr/@Value='" & sIdVal & "']"), XmlElement)
            If xeHObject Is Nothing Then
                Exit Sub
            End If
            sClassName = xeOtherHObject.GetAttribute("Class")

            xnlTestedLinks = m_xeSpotObjLinks.SelectNodes("Link[DBObject/ObjectAttr/@Name='" & sName & "' and DBObject/ObjectAttr/@Value=" & Quote4XmlSelect(sValue) & "]")
            blnLayerFound = False
            For Each xeTestedLink In xnlTestedLinks
                sSpotId1 = xeTestedLink.SelectSingleNode("Spot/@SpotID").InnerText
                sLayer1 = m_xeData.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc/Spots/svg:svg/svg:g[svg:g/@id='" & sSpotId1 & "']/@title", Me.NamespaceManager).Value
                If sLayer1 = sLayer2 Then
                    blnLayerFound = True
                    Exit For
                End If
            Next
            If Not blnLayerFound Then
                vdbProblemsDictionary = New Hashtable
                vdbProblemsDictionary.Add("Class", sClassName)
                vdbProblemsDictionary.Add("ErrId", "Del")
                vdbProblemsDictionary.Add("SpotID", sSpotId2)
                vdbProblemsDictionary.Add("Layer", sLayer2)
                vdbProblemsDictionary.Add("Name", sName)
                vdbProblemsDictionary.Add("Value", sValue)
                vdbProblemsDictionary.Add(m_sXMLIDName, sIdVal)
                results.Add(vdbProblemsDictionary)
                ' SetFilters marks this instance's object, found by the shared XML id, as removed.
                SetFilters(xeHObject, "Removed")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Two spots match when they have the same number of coordinates and their area, length and
    ''' centroid agree within 0.0005 times the sum of the two values, which is 0.1% of their mean.
    ''' For example, areas 100 and 100.09 give a tolerance of 0.100045 against a difference of 0.09,
    ''' so they match.
    ''' </summary>
    <CLSCompliant(False)> _
    Private Shared Function CompareEntities(ByVal first As IElement, _
                                    ByVal second As IElement) As Boolean
        Dim dblValueExp As Double, dblValueFnd As Double, dblEpsilon As Double

        If first.GetNoOfCoordsData <> second.GetNoOfCoordsData Then
            Return False
        End If
        dblValueExp = first.GetArea
        dblValueFnd = second.GetArea
        dblEpsilon = 0.0005 * (dblValueExp + dblValueFnd)
        If Math.Abs(dblValueExp - dblValueFnd) > dblEpsilon Then
            Return False
        End If
        dblValueExp = first.GetLength
        dblValueFnd = second.GetLength
        dblEpsilon = 0.0005 * (dblValueExp + dblValueFnd)
        If Math.Abs(dblValueExp - dblValueFnd) > dblEpsilon Then
            Return False
        End If
        ' The tolerance scales with the size of the values, so centroid coordinates near the
        ' origin are compared almost exactly.
        dblValueExp = first.XCentrum
        dblValueFnd = second.XCentrum
        dblEpsilon = 0.0005 * Math.Abs(dblValueExp + dblValueFnd)
        If Math.Abs(dblValueExp - dblValueFnd) > dblEpsilon Then
            Return False
        End If
        dblValueExp = first.YCentrum
        dblValueFnd = second.YCentrum
        dblEpsilon = 0.0005 * Math.Abs(dblValueExp + dblValueFnd)
        If Math.Abs(dblValueExp - dblValueFnd) > dblEpsilon Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Every linked object in the data starts at "def". The loop stops at the first
    ''' link whose object cannot be found.
    ''' </summary>
    Public Sub InitFilters()
        ' The // path collects links from the whole document, and each object is found anywhere by
        ' the link's attribute name and value.
        Dim sName As String, sValue As String, xeHObject As XmlElement, xeLink As XmlElement
        Dim xnlLink As XmlNodeList = m_xeData.SelectNodes("//SpotObjLinks/Link")
        For Each xeLink In xnlLink
            sName = xeLink.SelectSingleNode("DBObject/ObjectAttr/@Name").Value
            sValue = xeLink.SelectSingleNode("DBObject/ObjectAttr/@Value").Value
            xeHObject = DirectCast(m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & sName & "' and ObjectAttr/@Value=" & Quote4XmlSelect(sValue) & "]"), XmlElement)
            If xeHObject Is Nothing Then
                Exit Sub
            End If
            xeHObject.SetAttribute("Geometry", "def")
        Next
    End Sub
    ''' <summary>
    ''' Keeps a per-object Geometry code in the input data. An object at def takes any code; after
    ''' that only the u codes, uchg and udel, overwrite, and a u code on an object already holding
    ''' one gives mul. For example, def then Reported gives err, then Changed gives uchg, then
    ''' Removed gives mul. An empty Geometry likewise takes only u codes, and unlisted solutions
    ''' such as Added change nothing.
    ''' </summary>
    Public Sub SetFilters(ByVal xmlHobject As XmlElement, ByVal solution As String)
        If xmlHobject Is Nothing Then
            Return
        End If
        Dim sSolution As String, sId As String, sGeometry As String
        Dim xeHObject As XmlElement, xnID As XmlNode
        Select Case solution
            Case "Deleted"
                sSolution = "del"
            Case "Repaired"
                sSolution = "fix"
            Case "Reported"
                sSolution = "err"
            Case "Changed"
                sSolution = "uchg"
            Case "Removed"
                sSolution = "udel"
            Case Else
                sSolution = ""
        End Select
        If sSolution.Length = 0 Then
            Return
        End If
        xnID = xmlHobject.SelectSingleNode("ObjectAttr[@Name='" & m_sXMLIDName & "']/@Value")
        If xnID Is Nothing Then
            Exit Sub
        Else
            sId = xnID.InnerText
        End If
        ' The object is looked up again by id in the data, which is where the filter is
        ' written. It must exist there.
        xeHObject = DirectCast(m_xeData.SelectSingleNode("//HObject[ObjectAttr/@Name='" & m_sXMLIDName & "'and ObjectAttr/@Value='" & sId & "']"), XmlElement)
        sGeometry = xeHObject.GetAttribute("Geometry")
        If sGeometry = "def" Then
            xeHObject.SetAttribute("Geometry", sSolution)
        Else
            If sSolution.StartsWith("u", StringComparison.CurrentCulture) Then
                If sGeometry.StartsWith("u", StringComparison.CurrentCulture) Then
                    xeHObject.SetAttribute("Geometry", "mul")
                Else
                    xeHObject.SetAttribute("Geometry", sSolution)
                End If
            End If
        End If
    End Sub

End Class
