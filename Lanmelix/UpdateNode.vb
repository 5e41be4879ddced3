' Takes a node input holding an object-exchange element and an optional TOBISActions element. It
' registers each listed object's ID blocks with the Tobis web-service proxy and then, unless
' configured for export, imports the objects through the Hdoc component. InitConfig must run
' first: it reads the export flag, creates the proxy, resolves TobisClassId on every output
' ClassInfo that has a TobisClassName, and sets the options the import steps use. During
' registration each Object element is matched to its HObject by XMLID, and the GUID is written
' back into that HObject, so registration must come before ImportObjectsToHdoc removes the XMLID
' attributes. Web-service failures go through CheckResultAndLogErr, which logs them and lets the
' configured action dispatcher decide whether to throw.
Option Explicit On
Imports Torvirio.Lanmelix.Base
Imports System.Xml

Public Class UpdateNode
    Inherits Base.ProcessingNode
    Implements IDisposable

    'TOBIS web service interface
    Private m_TOBISproxy As Tobis
    ''' <summary>
    ''' Set from the TOBIS element's Available attribute in InitConfig; the TobisAvailable property
    ''' can switch it off per request but never on.
    ''' </summary>
    Private m_TOBISAvailable As Boolean
    ''' <summary>
    ''' Read from the HDocDB element's IniFile attribute and handed, with m_sUser and m_sPass, to
    ''' Hdoc.InitHDComponents on each import.
    ''' </summary>
    Private m_HDOCIniFile As String

    'Flag for processing mode
    Private m_fIsExport As Boolean

    'Ids passed to logger
    Private errIds() As String = {"info"}

    ''' <summary>
    ''' Rebuilt for each Object in RegisterObjectsInTobis and handed to Actions by CheckResult, so
    ''' an error event carries the GUID, alias, flags and ID-block values of the object being
    ''' registered.
    ''' </summary>
    Private m_Contxt4Evs As UpdateNodeContextForEvent

    'Context to handle action dispatching
    Private Enum MessageId
        ''' <summary>
        ''' Member names are written through ToString as the message id of error log entries, so
        ''' renaming one changes the log output.
        ''' </summary>
        RegisterNewObject
        ChangeObjectIdBlock
        ChangeGuid
        RegisterObjectAliasToGuid
        RegisterNewObjectWithGuid
        GetDomainId
        GetObjectClassId
    End Enum

    'Events related to action dispatching
    Private Enum EventId
        ''' <summary>
        ''' Each name, through ToString, is the key passed to Actions.GetAction, so renaming a
        ''' member changes which configured action applies to that error.
        ''' </summary>
        ErrorRegisterNewObject
        ErrorChangeObjectIdBlock
        ErrorChangeGuid
        ErrorRegisterObjectAliasToGuid
        ErrorRegisterNewObjectWithGuid
        ErrorGetDomainId
        ErrorGetObjectClassId
        ''' <summary>
        ''' Raised by VerifyAndOptionallyEmitEvent rather than by a failed web-service call.
        ''' </summary>
        ObjectsToBeDeletedFromDB
    End Enum

    'Installation option stating we want to load ... and also delete from DB...
    Private m_fFindDeletedObjects As Boolean = True

    'Installation option stating we want to update spots data with Sel=1 and delete
    'the grob=1 elements and add grob=2 ones
    Private m_fSelectiveSpotsUpdate As Boolean = False
    'Installation option stating we want to add Sel=0 attribute to all Redlininng 
    'vector elements. This will lead to an update but will not delete the Redlined
    'elements whose grob is 2 (only with this installation option disabled).
    Private m_fSelectiveRedlUpdate As Boolean = True
    'Data for hyperdoc connection '
    Private m_sUser As String
    ''' <summary>
    ''' Filled together with m_sUser from GetPasswordForHdoc in InitConfig and passed to
    ''' InitHDComponents when the import opens the Hdoc components.
    ''' </summary>
    Private m_sPass As String

    'Temporary storage for spot layers names and statuses
    Private m_htSpotLayers As Hashtable

    Private m_layersMode As Boolean

    'process input XML and export HyperDoc
    Protected Overrides Function ProcessRaw(ByVal xmlInput As System.Xml.XmlElement) As System.Xml.XmlElement
        ValidateInputXml(xmlInput)

        ' GetXmlNode returns Nothing for an absent element; a missing TOBISActions simply skips
        ' registration below.
        Dim xeHObjs As XmlElement = GetXmlNode(xmlInput, "TorvirioDataExchangeFormat")
        Dim xeTobisToDo As XmlElement = GetXmlNode(xmlInput, "TOBISActions")
        ' The TOBISActions part gets its own schema check here only when CheckSchema is False.
        If Not CheckSchema Then
            ValidateTobisActions(xeTobisToDo)
        End If

        'Register objects in TOBIS
        If TobisAvailable AndAlso Not xeTobisToDo Is Nothing Then
            ' Registration runs in both modes and before the import, because it needs the XMLID
            ' attributes that ImportObjectsToHdoc removes and may write GUIDs into the HObjects
            ' being imported.
            RegisterObjectsInTobis(xeTobisToDo, xeHObjs)
        End If
        'import virtual HObjects to HyperDoc
        If m_fIsExport Then
            ' In export mode the input comes back with any GUIDs added during registration, and
            ' nothing is imported.
            Return xmlInput
        End If
        Return ImportObjectsToHdoc(xeHObjs)
    End Function

    Public ReadOnly Property TobisAvailable() As Boolean
        Get
            TobisAvailable = m_TOBISAvailable
            ' When the configuration enables Tobis and a context element exists, the context
            ' property decides: the value is preset to False, and On Error Resume Next keeps it
            ' False if reading or converting the property raises an error. Example: Available="1"
            ' with a context value of "False" gives False; Available="0" gives False whatever the
            ' context holds.
            If TobisAvailable And Not ContextElement Is Nothing Then
                TobisAvailable = False
                On Error Resume Next
                TobisAvailable = CBool(Misc.GetPropertyInContext(ContextElement.OwnerDocument(), "TobisAvailable"))
            End If
        End Get
    End Property


    Public Shared Function GetXmlNode(ByVal xmlInput As System.Xml.XmlElement, ByVal nodeName As String) As XmlElement
        ' Selects the first child element with that name under xmlInput; the result is Nothing
        ' when there is none.
        Return CType(xmlInput.SelectSingleNode(nodeName), System.Xml.XmlElement)
    End Function

    Public Shared Sub ValidateTobisActions(ByVal xmlTobisToDo As XmlElement)
        If Not xmlTobisToDo Is Nothing Then
            ' Checks against TOBISTodoSchemaTxt; a Nothing element is accepted without any check.
            If Not Misc.ValidateXmlWithSchemaAsText(xmlTobisToDo, TOBISTodoSchemaTxt, String.Empty).Result Then
                ThrowException("'TOBISActions' XML is not correct. ")
            End If
        End If
    End Sub

    Private Shared Sub ThrowException(ByVal message As String)
        ' Every error raised by this class leaves as LanmelixException, the same type InitConfig
        ' uses to wrap communication failures.
        Throw New LanmelixException(message)
    End Sub

    Private Sub LogInfo(ByVal str As String)
        ' errIds(0) is "info", used as the message id for both info and warning entries.
        Logger.Write(NodeName, ILogWriter.MessageType.InfoMessage, errIds(0), str)
    End Sub

    Private Sub LogWarning(ByVal str As String)
        Logger.Write(NodeName, ILogWriter.MessageType.WarningMessage, errIds(0), str)
    End Sub


    Private Function GetEquivalentHObj(ByVal xmlid As String, ByVal hobjs As System.Xml.XmlElement) As XmlElement
        ' The leading // searches the whole owner document, not only the hobjs subtree. The two
        ' tests are applied to the ObjectAttr children independently, not to one and the same
        ' child.
        Dim xpath As String = "//HObject[ObjectAttr/@Name='" + XmlIdName + "' and ObjectAttr/@Value='" + xmlid + "']"
        Dim xnlHobjs As XmlNodeList = hobjs.SelectNodes(xpath)
        ' No match is only a warning; the caller then skips the whole Object entry, so nothing is
        ' registered for it.
        If xnlHobjs.Count = 0 Then
            LogWarning("Missing HObject with XMLID=" + xmlid)
            Return Nothing
        End If
        ' Two or more matches abort processing, since the GUID could not be written back to a
        ' single HObject.
        If xnlHobjs.Count > 1 Then
            ThrowException("Too many HObjects with XMLID=" + xmlid)
        End If
        Return CType(xnlHobjs(0), XmlElement)
    End Function

    Private Function GetGlobalIDName(ByVal objClassId As Integer) As String
        Dim clsinf As ClassInfo
        ' Relies on the TobisClassId values resolved in InitConfig; the first ClassInfo whose id
        ' matches supplies the field name.
        For Each clsinf In OutputClassInfos()
            If clsinf.TobisClassId = objClassId Then
                Return clsinf.GlobalIdFieldName
            End If
        Next
        ' An id with no matching ClassInfo aborts processing, with the id in the message.
        ThrowException("Not found ClassInfo object for '" & objClassId & "' TOBIS object class id")
        Return ""
    End Function

    Public Sub RegisterObjectsInTobis(ByVal xmlTobisToDo As XmlElement, ByVal xmlHobjectList As XmlElement)
        ' Both caches live for one call: domain name to id, and "domainId|className" to class id.
        ' Each distinct domain or class is therefore looked up on the server at most once per
        ' TOBISActions element.
        Dim htDomainIds As New Hashtable
        Dim htObjClassIds As New Hashtable
        Dim nodesTobisToDo As XmlNodeList = xmlTobisToDo.SelectNodes("Object")
        Dim nodeTobisToDo As XmlElement
        For Each nodeTobisToDo In nodesTobisToDo
            ' Guid stays Nothing when the attribute is absent. RegisterOrFixIDBlock takes it
            ' ByRef, so after the first ID block registers a new object, later ID blocks of the
            ' same Object use the returned GUID. Example: an Object with no GUID and two IDBlocks
            ' calls RegisterNewObject for the first block and the alias or fix path for the
            ' second.
            Dim Guid As String = Nothing
            If nodeTobisToDo.HasAttribute("GUID") Then
                Guid = nodeTobisToDo.GetAttribute("GUID")
            End If
            ' Without an XMLID the lookup searches with an empty value.
            Dim xmlId As String = ""
            If nodeTobisToDo.HasAttribute("XMLID") Then
                xmlId = nodeTobisToDo.GetAttribute("XMLID")
            End If
            ' GetAttribute yields an empty string, not Nothing, when GUIDAlias is absent, which
            ' the Length test below relies on.
            Dim sGUIDAlias As String = nodeTobisToDo.GetAttribute("GUIDAlias")

            Dim hobj As XmlElement = GetEquivalentHObj(xmlId, xmlHobjectList)
            If Not hobj Is Nothing Then
                ' A fresh context per Object keeps the values of a previous Object out of its
                ' events. Within one Object, later ID blocks overwrite equal keys and add new
                ' ones.
                m_Contxt4Evs = New UpdateNodeContextForEvent
                m_Contxt4Evs.AddItem("GUID", Guid)
                m_Contxt4Evs.AddItem("GUID Alias", sGUIDAlias)

                Dim idblocksList As XmlNodeList = nodeTobisToDo.SelectNodes("IDBlock")
                Dim idblock As XmlElement
                For Each idblock In idblocksList
                    ' Only the exact text "1" counts as true, though the schema types Output and
                    ' Fix as integers.
                    Dim bOutput As Boolean = idblock.HasAttribute("Output") AndAlso idblock.GetAttribute("Output") = "1"
                    Dim bFixFlag As Boolean = idblock.HasAttribute("Fix") AndAlso idblock.GetAttribute("Fix") = "1"
                    m_Contxt4Evs.AddItem("Output domain", CStr(bOutput))
                    m_Contxt4Evs.AddItem("Fix only", CStr(bFixFlag))
                    ' Domain and class are resolved before the ID block is built, so a failed
                    ' lookup stops before any registration call for this block.
                    Dim domainId As Integer = GetDomainId(idblock, htDomainIds)
                    Dim objClassId As Integer = GetObjectClassId(idblock, domainId, htObjClassIds)
                    Dim TOBISIdBlock As XmlElement
                    If bOutput Then
                        'block belongs to the outgoing ObjectLinks2
                        TOBISIdBlock = TranslateFromHObject(hobj)
                        m_Contxt4Evs.AddItem(TOBISIdBlock)
                        RegisterOrFixIDBlock(Guid, TOBISIdBlock, domainId, objClassId, hobj, xmlId, bFixFlag)
                        ' In fix mode the HObject is left unchanged. Otherwise the GUID, possibly
                        ' just assigned by RegisterNewObject, is stored in the HObject's global-id
                        ' attribute.
                        If Not bFixFlag Then
                            ImproveHObject(Guid, objClassId, hobj)
                        End If
                    Else
                        'block belongs to the incoming ObjectLinks2
                        TOBISIdBlock = TranslateFromTobisAction(idblock)
                        m_Contxt4Evs.AddItem(TOBISIdBlock)
                        RegisterOrFixIDBlock(Guid, TOBISIdBlock, domainId, objClassId, hobj, xmlId, bFixFlag)
                    End If
                Next
                ' Runs once per Object after all its ID blocks, with the GUID as it stands after
                ' them. An Object that had no GUID attribute is therefore aliased under the newly
                ' registered one.
                If sGUIDAlias.Length Then
                    AliasGUIDs(Guid, sGUIDAlias, xmlId, hobj)
                End If
            End If
        Next

        LogInfo("Objects registered in TOBIS.")
    End Sub

    'Register or fix id block in Tobis
    Private Sub RegisterOrFixIDBlock(ByRef Guid As String, ByVal TOBISIdBlock As XmlElement, ByVal domainId As Integer, ByVal objClassId As Integer, ByVal hobj As XmlElement, ByVal xmlId As String, ByVal fFixInTOBIS As Boolean)
        ' result stays Nothing until a branch sets it; ev and mi follow the last call made, so an
        ' error is reported against that call.
        Dim result As RequestResultWithXml = Nothing
        Dim ev As EventId
        Dim mi As MessageId

        'register new object
        If Guid Is Nothing Then
            result = m_TOBISproxy.RegisterNewObject(TOBISIdBlock, objClassId, domainId)
            CheckResultAndLogErr(result, xmlId, MessageId.RegisterNewObject, EventId.ErrorRegisterNewObject, hobj)
            ' The GUID is read from the returned XML after the result check and flows back to the
            ' caller through the ByRef parameter.
            Guid = result.Xml.GetAttribute("GUID")
        Else
            If fFixInTOBIS Then
                ev = EventId.ErrorChangeObjectIdBlock
                mi = MessageId.ChangeObjectIdBlock
                result = m_TOBISproxy.ChangeObjectIdBlock(TOBISIdBlock, objClassId, domainId, Guid)
            End If
            'if input error code, we have to change GUID
            If fFixInTOBIS = False OrElse (result.ResultCode = 5 OrElse result.ResultCode = 29) Then
                ev = EventId.ErrorRegisterObjectAliasToGuid
                mi = MessageId.RegisterObjectAliasToGuid
                result = m_TOBISproxy.RegisterObjectAliasToGuid(TOBISIdBlock, objClassId, domainId, Guid)
                'if input error code, register new object with guid
                Select Case result.ResultCode
                    Case 5, 29 ' owner error
                        ev = EventId.ErrorRegisterNewObjectWithGuid
                        mi = MessageId.RegisterNewObjectWithGuid
                        result = m_TOBISproxy.RegisterNewObjectWithGuid(TOBISIdBlock, objClassId, domainId, Guid)
                End Select
            End If
            ' Only the final call in the chain is checked, so an earlier 5 or 29 that led to a
            ' fallback is neither logged nor dispatched.
            CheckResultAndLogErr(result, xmlId, mi, ev, hobj)
        End If
    End Sub

    'Set one guid as alias of another
    Private Sub AliasGUIDs(ByVal sOldGUID As String, ByVal sNewGUID As String, ByVal xmlId As String, ByVal hobj As XmlElement, Optional ByVal fOldAsMain As Boolean = True)
        Dim result As RequestResult
        ' Calls ChangeGuid with the arguments in one order and, when that succeeds and fOldAsMain
        ' is True, again in reverse order; only the result of the last call is checked.
        result = m_TOBISproxy.ChangeGuid(sOldGUID, sNewGUID)
        If result.ResultCode = 0 And fOldAsMain Then
            result = m_TOBISproxy.ChangeGuid(sNewGUID, sOldGUID)
        End If
        CheckResultAndLogErr(result, xmlId, MessageId.ChangeGuid, EventId.ErrorChangeGuid, hobj)
        ' The message names alias and main GUID according to fOldAsMain. With the default True it
        ' reads "GUID '<GUIDAlias>' registered as alias for GUID '<object GUID>'".
        LogInfo(String.Format(System.Globalization.CultureInfo.CurrentCulture, _
            "GUID '{0}' registered as alias for GUID '{1}'.", _
            IIf(fOldAsMain, sNewGUID, sOldGUID), IIf(Not fOldAsMain, sNewGUID, sOldGUID)))
    End Sub

    'Store object Guid in HObject
    Private Sub ImproveHObject(ByVal GUID As String, ByVal objClassId As Integer, ByVal hobj As XmlElement)
        ' The attribute name depends on the class id; GetGlobalIDName throws if no output
        ' ClassInfo carries that TobisClassId.
        Dim GlobId As String = GetGlobalIDName(objClassId)
        Dim xeObjAttr As XmlElement = CType(hobj.SelectSingleNode("ObjectAttr[@Name = """ + GlobId + """]"), XmlElement)
        ' An existing ObjectAttr with that name is reused, so repeated registrations overwrite the
        ' value instead of adding duplicates.
        If xeObjAttr Is Nothing Then
            xeObjAttr = hobj.OwnerDocument.CreateElement("ObjectAttr")
            xeObjAttr.SetAttribute("Name", GlobId)
            hobj.AppendChild(xeObjAttr)
        End If
        xeObjAttr.SetAttribute("Value", GUID)
        ' Overwrites any earlier Status, so an HObject marked "del" that receives a GUID here is
        ' no longer picked up by the deleted-object steps.
        hobj.SetAttribute("Status", "upd")
    End Sub

    'Get or register domain from TOBIS
    Private Function GetDomainId(ByVal idblock As XmlElement, ByVal domainIds As Hashtable) As Integer
        ' DomainName wins over DomainId when both are given. Names are cached, while numeric ids
        ' are used directly without a server call.
        Dim sDomain As String = idblock.GetAttribute("DomainName")
        Dim domainId As Integer
        If (sDomain = String.Empty) Then
            Dim sIdDomain As String = idblock.GetAttribute("DomainId")

            If (sIdDomain = String.Empty) Then
                ThrowException("Missing 'DomainName' or 'DomainId' attribute")
            End If
            ' Parsed with the current culture; a non-numeric value raises FormatException rather
            ' than LanmelixException.
            domainId = Convert.ToInt32(sIdDomain, Globalization.CultureInfo.CurrentCulture)
        Else
            If domainIds.ContainsKey(sDomain) Then
                domainId = CInt(domainIds(sDomain))
            Else
                Dim domainResult As RequestResultWithId = m_TOBISproxy.GetDomainId(sDomain)
                ' No HObject is involved here, so the error is logged as a plain entry.
                CheckResultAndLogErr(domainResult, XmlIdName, MessageId.GetDomainId, EventId.ErrorGetDomainId)
                domainId = domainResult.Id
                domainIds.Add(sDomain, domainId)
            End If
        End If
        Return domainId
    End Function

    'Get or register object class from TOBIS
    Private Function GetObjectClassId(ByVal idblock As XmlElement, ByVal domainId As Integer, ByVal objClassIds As Hashtable) As Integer
        ' Same precedence as GetDomainId: a class name is resolved within the domain, while a
        ' numeric ObjectClassId is returned as it is, uncached.
        Dim className As String = idblock.GetAttribute("ObjectClassName")

        ' Object klasse unknown and it has to be determined
        If className = [String].Empty Then
            Dim szClassId As String = idblock.GetAttribute("ObjectClassId")
            If szClassId = [String].Empty Then
                ThrowException("Missing 'ObjectClassName' or 'ObjectClassId' attribute")
            End If
            Return Convert.ToInt32(szClassId, Globalization.CultureInfo.CurrentCulture)
        End If

        'Object class known and id has to be checked
        'before calling TOBIS server
        'First of all, check if object class id was checked
        'In this case, it can be found in "objClassIds" hash table
        Dim classinfo As String = CStr(domainId) + "|" + className
        ' The key combines domain and name, e.g. domain 7 and class "Pipe" give "7|Pipe", so the
        ' same class name in two domains is cached separately.
        If objClassIds.ContainsKey(classinfo) Then
            Return CInt(objClassIds(classinfo))
        End If

        'Check object class id in TOBIS
        Dim objClassResult As RequestResultWithId = m_TOBISproxy.GetObjectClassId(className, domainId)
        CheckResultAndLogErr(objClassResult, XmlIdName, MessageId.GetObjectClassId, EventId.ErrorGetObjectClassId)
        objClassIds.Add(classinfo, objClassResult.Id)
        Return objClassResult.Id
    End Function

    'convert from hobject to xml content
    'appropiated to regitering objecs in TOBIS
    Private Function TranslateFromHObject(ByVal hobj As XmlElement) As XmlElement
        Dim doc As New System.Xml.XmlDocument
        ' A standalone document whose root IDBlock lies in the Tobis namespace, the shape the
        ' proxy calls receive.
        Dim xeIDBlock As XmlElement = doc.CreateElement("IDBlock", "http://Torvirio/TOBIS")
        doc.AppendChild(xeIDBlock)
        ' The HObject's Class attribute selects the output ClassInfo, whose IdBlockFields define
        ' which key values are sent.
        Dim clsinf As ClassInfo = OutputClassInfos().Item(hobj.GetAttribute("Class"))
        Dim properties As Collection = Misc.GetKeyValuesCollection(hobj, clsinf).Result

        Dim hashent As DictionaryEntry
        ' Loop for adding reqired attributes for registering in TOBIS DB 
        For Each hashent In clsinf.IdBlockFields
            'Tobis requirements as they are specified on the hashtable 
            Dim sValue As String = CStr(properties.Item(hashent.Key))
            Dim xeObjAttr As XmlElement = doc.CreateElement(CType(hashent.Key, String), "http://Torvirio/TOBIS")
            xeObjAttr.InnerText = sValue
            xeIDBlock.AppendChild(xeObjAttr)
        Next
        ' A ClassInfo with no IdBlockFields would produce an empty block, which is rejected here.
        If Not xeIDBlock.HasChildNodes Then
            ThrowException("Unexpected missing of child elements in HObject")
        End If
        Return xeIDBlock
    End Function


    'convert from tobis action to xml content
    'appropiated to regitering objecs in TOBIS
    Private Shared Function TranslateFromTobisAction(ByVal idblock As XmlElement) As XmlElement
        Dim doc As New System.Xml.XmlDocument
        Dim xeIDBlock As XmlElement = doc.CreateElement("IDBlock", "http://Torvirio/TOBIS")
        doc.AppendChild(xeIDBlock)
        Dim nlProperties As XmlNodeList = idblock.SelectNodes("Property")
        ' An IDBlock with no Property children is rejected before anything is built; the schema
        ' also requires at least one.
        If nlProperties.GetEnumerator().MoveNext() = False Then
            ThrowException("Unexpected missing of child element in TOBISToDo XML")
        End If

        Dim xeProperty As XmlElement
        For Each xeProperty In nlProperties
            Dim sPropertyName As String = xeProperty.GetAttribute("Name")
            Dim sPropertyValue As String = xeProperty.GetAttribute("Value")
            ' The Name attribute becomes the element name, so it must be a valid XML name or
            ' CreateElement throws.
            Dim xeObjAttr As XmlElement = doc.CreateElement(sPropertyName, "http://Torvirio/TOBIS")
            xeObjAttr.InnerText = sPropertyValue
            xeIDBlock.AppendChild(xeObjAttr)
        Next
        Return xeIDBlock
    End Function

    'verify and log error if it is the case
    'and the action is registered with that purpose
    Private Sub CheckResult(ByVal result As RequestResult, ByVal ev As EventId)
        ' Any action other than Proceed, such as Abort or Skip, throws. The per-object
        ' context is set first so the dispatcher sees the data of the object being processed.
        If result.ResultCode <> 0 Then
            Actions.Context = m_Contxt4Evs
            Dim act As Base.ActionDispatcher.Action = Actions.GetAction(ev.ToString())
            ' The web-service error text becomes the exception message.
            If act <> Base.ActionDispatcher.Action.Proceed Then ThrowException(result.ErrorMessage)
        End If
    End Sub

    Private Sub CheckResultAndLogErr(ByVal result As RequestResult, _
        ByVal sXMLIDName As String, _
        ByVal mi As MessageId, _
        ByVal ev As EventId, _
        Optional ByVal xeHObj As XmlElement = Nothing)

        ' A zero result code is success and is not logged; CheckResult below still runs but does
        ' nothing for it.
        If result.ResultCode <> 0 Then
            ' Example: code 29 with description "x" gives "WebService error num: 29; Description:
            ' 'x'."
            Dim message As String = _
                String.Format(System.Globalization.CultureInfo.CurrentCulture, _
                    "WebService error num: {0}; Description: '{1}'.", _
                    result.ResultCode, result.ErrorMessage)
            ' With an HObject, the entry goes through Misc.LogHobject using the input class infos;
            ' without one it is a plain error entry. Either way the MessageId name is the message
            ' id.
            If Not xeHObj Is Nothing Then
                Misc.LogHobject(Logger, NodeName, sXMLIDName, ILogWriter.MessageType.ErrorMessage, mi.ToString(), message, xeHObj, InputClassInfos())
            Else
                Logger.Write(NodeName, ILogWriter.MessageType.ErrorMessage, mi.ToString(), message)
            End If
        End If
        ' Logging always comes before the action lookup, so an error that ends in an exception is
        ' already in the log.
        CheckResult(result, ev)
    End Sub


    ' Processes objects to be exported - XmlIds are no longer needed, but may screw historial info
    ' Input XML structure is destroyed by this functions
    Private Sub RemoveXMLIDs(ByVal hobjs As XmlElement)
        ' The // removes every ObjectAttr named XmlIdName in the whole owner document, not only
        ' those under hobjs.
        Dim xpath As String = "//ObjectAttr[@Name=""" + XmlIdName + """]"
        Dim xnlXmlIds As XmlNodeList = hobjs.SelectNodes(xpath)
        Dim xeXMLId As XmlElement
        For Each xeXMLId In xnlXmlIds
            xeXMLId.ParentNode.RemoveChild(xeXMLId)
        Next
    End Sub

    Public Function ImportObjectsToHdoc(ByVal xmlHobjectList As XmlElement) As XmlElement
        'Remove old Xml ids because they screw history
        RemoveXMLIDs(xmlHobjectList)
        ' Must run before the branch below, because a Skip answer turns m_fFindDeletedObjects on.
        VerifyAndOptionallyEmitEvent(xmlHobjectList)
        Dim xeHObjsProcessing As XmlElement
        If m_fFindDeletedObjects Then
            ' Deleted objects are stripped from a copy, so the returned list still contains them.
            ' Without stripping, the original is processed in place and also receives the Sel
            ' attributes.
            xeHObjsProcessing = Misc.CopyXml(xmlHobjectList)

            RemoveDeletedHObjects(xeHObjsProcessing)
        Else
            xeHObjsProcessing = xmlHobjectList
        End If
        ' Sel attributes and layers are added after stripping, so they land only on objects that
        ' will be imported.
        InsertSelectiveVectorsUpdateAttrs(xeHObjsProcessing)
        RegisterObjsInHDoc(xeHObjsProcessing)
        LogInfo("LANMELIX DatabaseUpdate Node ended.")
        ' Returns the original list, not the one handed to the import.
        Return xmlHobjectList
    End Function

    Private Shared Sub AddLayerElement(ByVal xeSvg As XmlElement, ByVal sLayerName As String, ByVal sLayerStat As String)
        ' A new SVG group carrying the layer name in title and its status; the class attribute is
        ' set in a separate namespace.
        Dim xeLayer As XmlElement = xeSvg.OwnerDocument.CreateElement("svg", "g", "http://www.w3.org/2000/svg")

        xeLayer.SetAttribute("title", sLayerName)
        xeLayer.SetAttribute("class", "http://torvirio.example/DTD/vdb10.dtd", "layer")
        xeLayer.SetAttribute("status", sLayerStat)
        ' Inserted before the first child, so when several layers are added, the last one ends up
        ' first.
        If xeSvg.HasChildNodes Then
            xeSvg.InsertBefore(xeLayer, CType(xeSvg.FirstChild, XmlElement))
        Else
            xeSvg.AppendChild(xeLayer)
        End If
    End Sub

    Private Shared Sub InsertSelectiveVectorsUpdateAttr(ByVal xeImported As XmlElement, _
        ByVal sElemName As String, _
        ByVal sAttrName As String, _
        ByVal sAttrValue As String, _
        Optional ByVal htLayers As Hashtable = Nothing)
        ' Maps the svg prefix so the svg:svg child can be found below.
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(xeImported.OwnerDocument.NameTable)
        nsmgr.AddNamespace("svg", "http://www.w3.org/2000/svg")
        Dim xe As XmlElement
        ' // searches the whole owner document for elements of that name and skips those whose
        ' Status is "unc"; elements without Status are included.
        For Each xe In xeImported.SelectNodes("//" & sElemName & "[not(@Status='unc')]")
            xe.SetAttribute(sAttrName, sAttrValue)
            If htLayers Is Nothing = False Then
                ' One layer group per entry in htLayers is added to the first svg:svg child of
                ' each selected element.
                Dim xeSvg As XmlElement = CType(xe.SelectSingleNode("svg:svg", nsmgr), XmlElement)
                Dim hEntry As DictionaryEntry
                For Each hEntry In htLayers
                    AddLayerElement(xeSvg, CType(hEntry.Key, String), CType(hEntry.Value, String))
                Next
            End If
        Next
    End Sub

    Private Sub InsertSelectiveVectorsUpdateAttrs(ByVal xeImported As XmlElement)
        ' Spots receive Sel="1" plus the configured layer groups.
        If m_fSelectiveSpotsUpdate Then
            InsertSelectiveVectorsUpdateAttr(xeImported, "Spots", "Sel", "1", m_htSpotLayers)
        End If
        ' Sel=0 is added when the option is on, as the field comment describes.
        If m_fSelectiveRedlUpdate Then
            ' Redlining receives Sel="0" and no layer groups.
            InsertSelectiveVectorsUpdateAttr(xeImported, "Redlining", "Sel", "0")
        End If
    End Sub

    'verifica si es necesario y en ese caso emite al usuario: por control de la versión
    'el evento necesario para que se eliminen de la DB los objetos eliminados en el export
    Private Sub VerifyAndOptionallyEmitEvent(ByVal xeHObjs As XmlElement)
        ' Maps each offered action to the label shown for it.
        Dim hash As Hashtable = New Hashtable
        Dim msg As String = "There are objects to be deleted from database."
        Dim optn As String = "Do not proceed unless you are absolutely sure."
        ' There is nothing to ask when deleted objects are stripped anyway, or when no HObject has
        ' Status "del".
        If m_fFindDeletedObjects Then Return
        If xeHObjs.SelectSingleNode("//HObject[@Status='del']") Is Nothing Then Return
        hash.Add(Base.ActionDispatcher.Action.Abort, "Abort")
        hash.Add(Base.ActionDispatcher.Action.Skip, "Filter out objects to be deleted")
        hash.Add(Base.ActionDispatcher.Action.Proceed, "Proceed with delete")
        Actions.Context = New ContextForEvent("Deleting objects", msg + " " + optn, hash)

        ' Abort, or any action other than Proceed or Skip, stops processing.
        Select Case Actions.GetAction(EventId.ObjectsToBeDeletedFromDB.ToString())
            Case Base.ActionDispatcher.Action.Proceed
                LogInfo("Objects will be deleted from database.")
            Case Base.ActionDispatcher.Action.Skip
                ' Skip switches to stripping for this import. Because the field stays set, later
                ' imports by this instance strip as well, until InitConfig reads it again.
                m_fFindDeletedObjects = True
            Case Else
                Throw New LanmelixException(msg)
        End Select
    End Sub

    Private Sub RemoveDeletedHObjects(ByVal xeHObjs As XmlElement)
        ' Searches the whole owner document of the copy; each match is handed to
        ' Misc.RemoveHobject with the input class infos.
        Dim xnlHObjs As XmlNodeList = xeHObjs.SelectNodes("//HObject[@Status='del']")
        Dim xeHObj As XmlElement
        For Each xeHObj In xnlHObjs
            Misc.RemoveHobject(xeHObj, InputClassInfos())
        Next
    End Sub

    Private Sub RegisterObjsInHDoc(ByVal hobjs As XmlElement)
        ' The Hdoc component takes an MSXML DOM, so the System.Xml content is moved over as text.
        Dim xmlInput As MSXML2.DOMDocument30 = New MSXML2.DOMDocument30Class
        Dim hdoc As New Hdoc(Me)
        ' Called before the Try, so if it fails UninitializeHDComponents is not reached.
        hdoc.InitHDComponents(m_HDOCIniFile, m_sUser, m_sPass)
        Dim flags As Long
        'Changing contract routine to use a xmlInput doc.
        xmlInput.loadXML(hobjs.SelectSingleNode("//HDocDatabase").OuterXml)
        flags = 0
        ' Flags stay 0 unless layers mode is on.
        If m_layersMode Then flags = &H10
        Try
            hdoc.Import(xmlInput.documentElement, flags)
        Finally
            hdoc.UninitializeHDComponents()
            hdoc = Nothing
        End Try
        LogInfo("HyperDoc import succeeded.")
    End Sub

    Private Shared Function GetBooleanAttributeFromXml(ByVal element As XmlElement, ByVal attribute As String) As Boolean
        ' "0" reads as False and any other integer as True. An absent attribute gives an empty
        ' string, which Convert.ToInt32 rejects with FormatException.
        Return Convert.ToInt32(element.GetAttribute(attribute), System.Globalization.CultureInfo.CurrentCulture) <> 0
    End Function

    ''' <summary>
    ''' Describes a LANMELIXNodeInput root holding a required TorvirioDataExchangeFormat and an
    ''' optional TOBISActions, in either order, each with unchecked local-namespace children.
    ''' </summary>
    Private Const inputXMLSchemaTxt As String = "" & _
        "<?xml version=""1.0"" encoding=""utf-8"" ?>" & _
        "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"">" & vbCrLf & _
        "  <xs:element name=""LANMELIXNodeInput"">" & vbCrLf & _
        "    <xs:complexType>" & vbCrLf & _
        "      <xs:all>" & vbCrLf & _
        "        <xs:element name=""TorvirioDataExchangeFormat"" type=""anyelemType""/>" & vbCrLf & _
        "        <xs:element name=""TOBISActions"" type=""anyelemType"" minOccurs=""0"" />" & vbCrLf & _
        "      </xs:all>" & vbCrLf & _
        "    </xs:complexType>" & vbCrLf & _
        "  </xs:element>" & vbCrLf & _
        "  <xs:complexType name=""anyelemType"">" & vbCrLf & _
        "    <xs:sequence>" & vbCrLf & _
        "      <xs:any namespace='##local' minOccurs='0' maxOccurs='unbounded' processContents='skip'/>" & vbCrLf & _
        "    </xs:sequence>" & vbCrLf & _
        "  </xs:complexType> " & vbCrLf & _
        "</xs:schema>"

    Public Overloads Overrides Sub InitConfig(ByVal xmlConfig As XmlElement)
        ' Base configuration comes first; the steps below read child elements of xmlConfig.
        MyBase.InitConfig(xmlConfig)
        Dim attrNode As XmlNode = xmlConfig.SelectSingleNode("Export/@Apply")
        If Not attrNode Is Nothing Then
            ' Only "1" enables export; without Export/@Apply the field keeps its previous value,
            ' False for a new instance.
            m_fIsExport = attrNode.InnerText = "1"
        End If
        If Not m_fIsExport Then
            ' Class infos are fixed only for import mode.
            InputClassInfos.FixClassInfo()
            OutputClassInfos.FixClassInfo()
        End If

        Dim xeTOBIS As XmlElement = CType(xmlConfig.SelectSingleNode("TOBIS"), XmlElement)
        ' The TOBIS element has to exist, since its Available attribute is read unconditionally.
        m_TOBISAvailable = GetBooleanAttributeFromXml(xeTOBIS, "Available")
        If m_TOBISAvailable Then
            m_TOBISproxy = New Tobis
            Dim url As String = xeTOBIS.GetAttribute("URL")
            ' An empty or absent URL keeps the proxy's default address.
            If Not url Is Nothing AndAlso url <> "" Then
                m_TOBISproxy.Url = url
            End If
            m_TOBISproxy.Credentials = GetPasswordForTobis(xeTOBIS)
            Dim domainResult As RequestResultWithId
            ' Only this first call wraps communication failures in LanmelixException. Exceptions
            ' from later calls propagate unchanged.
            Try
                ' Resolves the domain named by OutputClassInfos.TobisDomain; its id is used to
                ' resolve every output class below.
                domainResult = m_TOBISproxy.GetDomainId(OutputClassInfos.TobisDomain)
            Catch ex As Exception
                Throw New LanmelixException("Cannot communicate with TOBIS server.", ex)
            End Try
            CheckResultAndLogErr(domainResult, XmlIdName, MessageId.GetDomainId, EventId.ErrorGetDomainId)
            Dim domainId As Integer = domainResult.Id
            Dim clinf As ClassInfo
            For Each clinf In OutputClassInfos()
                ' Only classes with a TobisClassName get a TobisClassId here, and GetGlobalIDName
                ' later depends on these ids.
                If (clinf.TobisClassName.Length) Then
                    Dim objClassResult As RequestResultWithId = m_TOBISproxy.GetObjectClassId(clinf.TobisClassName, domainId)
                    CheckResultAndLogErr(objClassResult, XmlIdName, MessageId.GetObjectClassId, EventId.ErrorGetObjectClassId)
                    clinf.TobisClassId = objClassResult.Id
                End If
            Next
        End If

        ' The same variable now holds the HDocDB element, whose IniFile attribute and credentials
        ' prepare the Hdoc import.
        xeTOBIS = CType(xmlConfig.SelectSingleNode("HDocDB"), XmlElement)
        m_HDOCIniFile = xeTOBIS.GetAttribute("IniFile")
        Dim credHdoc As LanmelixCredentials = GetPasswordForHdoc(m_HDOCIniFile, xeTOBIS)
        m_sUser = credHdoc.UserName
        m_sPass = credHdoc.Password

        ' Action settings must be loaded before ProcessRaw, since registration errors and the
        ' delete prompt are resolved through Actions.
        Actions.Init(CType(xmlConfig.SelectSingleNode("Actions"), XmlElement))
        ' What has to be done with deleted objest in exchange format is specified inside action element
        m_fFindDeletedObjects = Not (Misc.GetAttributeInConfig(xmlConfig, "StripDeletedObjectsInfoToAvoidDelFromDB", "Apply", True) = "0")

        ' When following node is not defined, then no vectors updates
        m_fSelectiveSpotsUpdate = Misc.GetAttributeInConfig(xmlConfig, "SelectiveVectorsUpdate/Spots", "Apply", True) = "1"
        ' Unlike the Spots lookup, this one passes "1" as a further argument; only a result of "1"
        ' turns the option on.
        m_fSelectiveRedlUpdate = Misc.GetAttributeInConfig(xmlConfig, _
            "SelectiveVectorsUpdate/Redlining", "Apply", True, "1") = "1"

        If m_fSelectiveSpotsUpdate Then
            ' Collects Name-to-Status pairs from each Layer child; a repeated Name makes
            ' Hashtable.Add throw.
            m_htSpotLayers = New Hashtable
            Dim xeSpotLayer As XmlElement
            For Each xeSpotLayer In xmlConfig.SelectNodes("SelectiveVectorsUpdate/Spots/Layer")
                Dim sLName As String = xeSpotLayer.GetAttribute("Name")
                Dim sLStatus As String = xeSpotLayer.GetAttribute("Status")
                m_htSpotLayers.Add(sLName, sLStatus)
            Next
        End If

        ' Any value other than "0" enables layers mode.
        m_layersMode = Misc.GetAttributeInConfig(xmlConfig, "ReplaceLayers", "Apply", True) <> "0"
    End Sub

    ''' <summary>
    ''' Requires TOBISActions to hold zero or more Object elements, each with at least one IDBlock,
    ''' and each IDBlock with at least one Property having Name and Value. Domain, class, Output and
    ''' Fix are optional attributes.
    ''' </summary>
    Private Const TOBISTodoSchemaTxt As String = "" & _
        "<?xml version=""1.0"" encoding=""utf-8"" ?>" & _
        "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"">" & vbCrLf & _
        "  <xs:complexType name=""IDBlockType"">" & vbCrLf & _
        "    <xs:sequence>" & vbCrLf & _
        "      <xs:element name=""Property"" type=""PropertyType"" minOccurs=""1"" maxOccurs=""unbounded""/>" & vbCrLf & _
        "    </xs:sequence>" & vbCrLf & _
        "    <xs:attribute name=""DomainName"" type=""xs:string"" use=""optional""/>" & vbCrLf & _
        "    <xs:attribute name=""DomainId"" type=""xs:integer"" use=""optional""/>" & vbCrLf & _
        "    <xs:attribute name=""ObjectClassName"" type=""xs:string"" use=""optional""/>" & vbCrLf & _
        "    <xs:attribute name=""ObjectClassId"" type=""xs:integer"" use=""optional""/>" & vbCrLf & _
        "    <xs:attribute name=""Output"" type=""xs:integer"" use=""optional""/>" & vbCrLf & _
        "    <xs:attribute name=""Fix"" type=""xs:integer"" use=""optional""/>" & vbCrLf & _
        "  </xs:complexType> " & vbCrLf & _
        "  <xs:complexType name=""PropertyType"">" & vbCrLf & _
        "    <xs:simpleContent>" & vbCrLf & _
        "      <xs:extension base=""xs:string"">" & vbCrLf & _
        "        <xs:attribute name=""Name"" type=""xs:string"" use=""required""/>" & vbCrLf & _
        "        <xs:attribute name=""Value"" type=""xs:string"" use=""required""/>" & vbCrLf & _
        "      </xs:extension>" & vbCrLf & _
        "    </xs:simpleContent>" & vbCrLf & _
        "  </xs:complexType>" & vbCrLf & _
        "  <xs:element name=""TOBISActions"">" & vbCrLf & _
        "    <xs:complexType>" & vbCrLf & _
        "      <xs:sequence>" & vbCrLf & _
        "        <xs:element name=""Object"" minOccurs=""0"" maxOccurs=""unbounded"">" & vbCrLf & _
        "          <xs:complexType>" & vbCrLf & _
        "            <xs:sequence>" & vbCrLf & _
        "              <xs:element name=""IDBlock"" type=""IDBlockType"" minOccurs=""1"" maxOccurs=""unbounded""/>" & vbCrLf & _
        "            </xs:sequence>" & vbCrLf & _
        "            <xs:attribute name=""GUID"" type=""xs:string"" use=""optional""/>" & vbCrLf & _
        "            <xs:attribute name=""XMLID"" type=""xs:string"" use=""optional""/>" & vbCrLf & _
        "            <xs:attribute name=""GUIDAlias"" type=""xs:string"" use=""optional""/>" & vbCrLf & _
        "          </xs:complexType>" & vbCrLf & _
        "        </xs:element>" & vbCrLf & _
        "      </xs:sequence>" & vbCrLf & _
        "    </xs:complexType>" & vbCrLf & _
        "  </xs:element>" & vbCrLf & _
        "</xs:schema>"

#Region "IDisposable implementation"
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The proxy is released only on an explicit Dispose call; when Tobis is unavailable,
        ' m_TOBISproxy is Nothing and there is nothing to release.
        If disposing Then
            If Not m_TOBISproxy Is Nothing Then
                m_TOBISproxy.Dispose()
            End If
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Finalization is suppressed once the managed release has run.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Event context for registration errors: a name-to-value table of the current object's data,
    ''' with an empty header and message and no action descriptions.
    ''' </summary>
    Private Class UpdateNodeContextForEvent
        Implements IEventContext

        Public Sub New()
            m_hs = New Hashtable
        End Sub

        Public Sub AddItem(ByVal sName As String, ByVal sValue As String)
            ' Replacing instead of adding lets a later ID block overwrite "Output domain", "Fix
            ' only" and equal field names without Hashtable.Add throwing on a duplicate key.
            If m_hs.Contains(sName) Then
                m_hs.Remove(sName)
            End If
            m_hs.Add(sName, sValue)
        End Sub

        Public Sub AddItem(ByVal xeTOBISIdBlock As XmlElement)
            Dim xeChild As XmlElement
            ' Each direct child element contributes its name and text, e.g. a child named Code
            ' with text "A1" adds Code = "A1".
            For Each xeChild In xeTOBISIdBlock.SelectNodes("*")
                AddItem(xeChild.Name, xeChild.InnerText)
            Next
        End Sub

        Public Function Context() As Hashtable Implements IEventContext.Context
            Return m_hs
        End Function

        Public Function ActionsDescription() As System.Collections.Hashtable Implements IEventContext.ActionsDescription
            ' Returns Nothing, so this context offers no action labels, unlike the ContextForEvent
            ' built in VerifyAndOptionallyEmitEvent.
            Return Nothing
        End Function

        Public Function Header() As String Implements IEventContext.Header
            Return ""
        End Function

        Public Function Message() As String Implements IEventContext.Message
            Return ""
        End Function

        Private m_hs As Hashtable
    End Class

#End Region

End Class
