Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Collections
Imports System.Text
Imports System.Globalization
Imports Torvirio.Lanmelix.Base

Public Class DomainsNode
    Inherits ProcessingNode
    Implements IDisposable

    Private m_fValidSuccess As Boolean
    Private m_xsltDest As New System.Xml.Xsl.XslCompiledTransform
    Private m_xeConvDBConfig As XmlElement

    Private m_TOBISProxy As Tobis

    Private m_sInputDomain As String
    Private m_iInputDomainID As Int32
    Private m_sOutputDomain As String
    Private m_iOutputDomainID As Int32

    Private m_DBConvInfo As DBConvertedInfo
    Private m_fUpdateObjects As Boolean = True

    ' namespace manager instance
    Private m_nsm As New XmlNamespaceManager(New NameTable)

    ' for checking guids non-uniq
    Private m_cGUIDs As Collection

    ' is this node doing Export
    Private m_fIsExport As Boolean = False


#Region "Class EventIds"
    ' class collecting ids of Events
    Private Class EventIds
        ''' <summary>
        ''' The private constructor keeps this class a holder for the Ev enum only.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Handlers look up configured actions by the member name, for example "evNoKey", so
        ''' renaming a member changes which configuration entry applies.
        ''' </summary>
        Public Enum Ev
            evKeyNonUnique = 0
            evNoKey = 1
            evErrGuid = 2
            evErrIdBlock = 3
            evGuidNonUnique = 4
        End Enum
    End Class
#End Region

#Region "Class CompoundHObjInfo"
    ''' <summary>
    ''' htClasses maps class name to a table of marshalled id block keys and XmlIds, used for
    ''' duplicate detection. htIds maps XmlId to the object's index in alObjs. alObjs holds the
    ''' objects in document order.
    ''' </summary>
    Private Class CompoundHObjInfo
        Public htClasses As New Hashtable
        Public htIds As New Hashtable
        Public alObjs As New ArrayList
    End Class
#End Region

#Region "Class ContextForEvent"
    ' class implementig IEventContext interface
    ' - class is used to pass useful data needed to provide context for event 
    '   to event processing proc
    Private Class ContextForEvent
        Implements IEventContext

        ' data members
        Public m_cis As ClassInfoCollection
        Public m_ho As HobjectInfo
        Private m_sHeader As String
        Private m_sMessage As String
        Private m_htActionsDescription As Hashtable

        ' creators
        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub New(ByVal cis As ClassInfoCollection, ByVal ho As HobjectInfo, ByVal sHeader As String, ByVal sMessage As String, ByVal htActionsDescription As Hashtable)
            MyBase.new()

            Me.m_cis = cis
            Me.m_ho = ho

            Me.m_sHeader = sHeader
            Me.m_sMessage = sMessage
            Me.m_htActionsDescription = htActionsDescription
        End Sub

        ' functions implementing IEventData interface ......................................
        Public Function Context() As Hashtable Implements IEventContext.Context
            Dim de As DictionaryEntry
            Dim htRet As New Hashtable

            ' put object identity data in hashtable
            htRet.Add("ObjCls", m_ho.ClassName)
            htRet.Add("GUID", m_ho.Guid)

            ' put all fields of ID block in has table
            For Each de In m_cis(m_ho.ClassName).IdBlockFields
                ' Hashtable.Add throws on a repeated key, so an id block field named "ObjCls" or
                ' "GUID" makes this fail.
                htRet.Add(de.Key, m_ho.IdBlockValuesCollection.Item(de.Key))
            Next

            Return htRet
        End Function

        Public Function Header() As String Implements IEventContext.Header
            Return Me.m_sHeader
        End Function

        Public Function Message() As String Implements IEventContext.Message
            Return Me.m_sMessage
        End Function

        Public Function ActionsDescription() As Hashtable Implements IEventContext.ActionsDescription
            Return Me.m_htActionsDescription
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Order matters. For export, the mirrored config must replace m_xeConvDBConfig before
    ''' DBConvertedInfo is built and before the converting stylesheet is generated, so both see the
    ''' same config.
    ''' </summary>
    Public Overrides Sub InitConfig(ByVal xmlConfig As XmlElement)
        Dim fTobisAvailable As Boolean = False
        Dim xn As XmlNode
        Dim xdTransformed As New XmlDocument
        Dim xnrConfig As XmlNodeReader
        Dim xpathdocConfig As XPathDocument
        Dim sbResultXML As StringBuilder
        Dim xwrtrResult As XmlWriter

        Dim xslConfig As Xsl.XslCompiledTransform

        Dim xelTobis As XmlElement

        MyBase.InitConfig(xmlConfig) ' reads in class infos and name

        'try find out if this node will be used for Export
        xn = xmlConfig.SelectSingleNode("Export/@Apply")
        If xn IsNot Nothing Then
            ' Only the exact text "1" turns on export; any other value, or no attribute, keeps
            ' import mode.
            m_fIsExport = xn.InnerText = "1"
        End If
        If m_fIsExport Then
            Me.InputClassInfos.FixClassInfo()
        Else
            Me.OutputClassInfos.FixClassInfo()
        End If

        Me.m_nsm.AddNamespace("t", "http://Torvirio/TOBIS")

        ' for Export we need to create mirror db config at first
        Me.m_xeConvDBConfig = Misc.GetXmlFromFileInConfig(xmlConfig, "CrossDomainInfo", "Name")
        If Me.m_fIsExport Then
            ' do transformation 
            xslConfig = Misc.SafeLoadXsl("MirrorDBConfig.xsl")
            xnrConfig = New XmlNodeReader(Me.m_xeConvDBConfig)
            xpathdocConfig = New XPathDocument(xnrConfig)
            sbResultXML = New StringBuilder
            xwrtrResult = XmlWriter.Create(sbResultXML)
            xslConfig.Transform(xpathdocConfig, xwrtrResult)
            ' create new db conv config
            xdTransformed.LoadXml(sbResultXML.ToString)
            Me.m_xeConvDBConfig = xdTransformed.DocumentElement
        End If

        Me.m_DBConvInfo = New DBConvertedInfo(Me.m_xeConvDBConfig, Me.m_fIsExport)

        ' getting domain names
        ' Actually here we know that validity of ClassInfoCollections is the same, so we
        ' will take TobisDomain from first, but I put check here anyway
        Me.m_sInputDomain = Me.InputClassInfos.TobisDomain
        Me.m_sOutputDomain = Me.OutputClassInfos.TobisDomain
        ' Both domain names must be non-empty, because they are resolved to TOBIS domain ids by
        ' name.
        If Me.m_sInputDomain.Length = 0 Or _
           Me.m_sOutputDomain.Length = 0 Then
            Throw New LanmelixException("'Domain' attribute not specified for 'ClassInfo' in configuration.")
        End If

        ' find out if tobis is used and preparing proxy class
        xelTobis = CType(xmlConfig.SelectSingleNode("TOBIS"), XmlElement)
        If xelTobis Is Nothing Then
            Throw New LanmelixException("'TOBIS' element not found in configuration.")
        End If

        ' The attribute must convert to Boolean. A missing attribute gives an empty string, which
        ' fails the conversion.
        fTobisAvailable = CType(xelTobis.GetAttribute("Available"), Boolean)
        If fTobisAvailable Then
            ' create proxy for tobis
            Me.m_TOBISProxy = New Tobis
            ' get url from config
            Dim sURL As String
            sURL = xelTobis.GetAttribute("URL")
            ' An empty URL keeps the proxy's default address.
            If sURL.Length <> 0 Then
                Me.m_TOBISProxy.Url = sURL
            End If

            ' fetch userid and password from config and crypt their values
            ' pass crypted userid and password via proxy class
            Me.m_TOBISProxy.Credentials = GetPasswordForTobis(xelTobis)
        End If

        ' init actions
        Me.Actions.Init(CType(xmlConfig.SelectSingleNode("Actions"), XmlElement))

        ' check if class info is correct comparing with domain config
        Dim sMsg As String = ""
        ' This one-to-one check runs only for export without TOBIS.
        If Me.m_fIsExport AndAlso Not fTobisAvailable AndAlso Not CheckClassInfoWithDBConfigForExport(sMsg) Then
            Throw New LanmelixException(sMsg)
        End If

        ' check if ClassInfo corresponds with db config
        If Not Me.m_DBConvInfo.CheckWithClassInfos(Me.InputClassInfos, Me.OutputClassInfos, sMsg, Me.XmlIdName) Then
            Throw New LanmelixException(sMsg)
        End If

        ' find invalid situations in terms of parent to child relationship
        sMsg = Me.m_DBConvInfo.CheckTobisHierarchy(Me.InputClassInfos, Me.OutputClassInfos)
        If sMsg <> String.Empty Then
            Throw New LanmelixException(sMsg)
        End If

        ' load and prepare XSL transform
        xslConfig = Misc.SafeLoadXsl("GenExpXSL.xsl")

        ' create new db conv config
        xdTransformed = New XmlDocument
        xnrConfig = New XmlNodeReader(Me.m_xeConvDBConfig)
        xpathdocConfig = New XPathDocument(xnrConfig)
        sbResultXML = New StringBuilder
        xwrtrResult = XmlWriter.Create(sbResultXML)
        xslConfig.Transform(xpathdocConfig, xwrtrResult)
        xdTransformed.LoadXml(sbResultXML.ToString)

        Me.m_xsltDest.Load(xdTransformed)

        ' get info if object should be updated
        Me.m_fUpdateObjects = Misc.GetAttributeInConfig(xmlConfig, "Channel", "UpdateObjects") = "1"
    End Sub

    ''' <summary>
    ''' Returns False with sMsg set on the first failing field. Only id block fields valued "." must
    ''' map one-to-one to a DB attribute by output name. Classes with no DB converted class are
    ''' skipped.
    ''' </summary>
    Private Function CheckClassInfoWithDBConfigForExport(ByRef sMsg As String) As Boolean
        Dim sRet As Boolean = True
        Dim ci As ClassInfo
        Dim dbci As DBConvertedClassInfo
        Dim de As DictionaryEntry

        ' check if TobisClassName is in ClassInfo in case export
        ' check if id blocks are only in relation one-to-one
        ' in db config (since tobis hierarchy is the same as output hierarchy
        ' if export is performed)
        ' for the ClassInfos for output
        For Each ci In Me.OutputClassInfos

            ' possible cast error will be trapped in CheckWithClassInfos
            dbci = Me.m_DBConvInfo.GetDBConvertedClassByOutputName(ci.ClassName)
            If dbci IsNot Nothing Then
                ' for every field of ID block
                For Each de In ci.IdBlockFields
                    If de.Value = "." AndAlso _
                            dbci.GetDBConvertedAttributeByOutputName(CType(de.Key, String)) Is Nothing Then
                        sRet = False
                        sMsg = "Class '" & ci.ClassName & _
                               "' Field '" & de.Key & _
                               "'. Field required " & _
                               "in IDBlock in ClassInfo is not in relation one-to-one in DBConfig."
                        Return sRet
                    End If
                Next
            End If
        Next

        Return sRet
    End Function

    ''' <summary>
    ''' Step order matters. Input errors are fixed or removed before the transform, so dropped
    ''' objects never reach the output domain. The output is validated and checked only after
    ''' conversion, because conversion can change id blocks. TStat is written after the output
    ''' fixes, so it shows the final status.
    ''' </summary>
    Protected Overrides Function ProcessRaw(ByVal xmlInput As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xdocInput As XmlDocument
        Dim xelTORVIRIODataExchangeFormat As XmlElement
        Dim xdocResult As XmlDocument
        ' Both CompoundHObjInfo instances are created fresh for each call. m_cGUIDs is also reset
        ' below, so GUID uniqueness is checked within one input document only.
        Dim choiIn, choiOut As New DomainsNode.CompoundHObjInfo

        ' init guids hash-table
        Me.m_cGUIDs = New Collection

        ' validate input xml
        Me.ValidateInputXml(xmlInput)

        ' read input xml
        xdocInput = Me.ReadInputXML(xmlInput)

        ' get torvirio node
        xelTORVIRIODataExchangeFormat = CType(xdocInput.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/*"), XmlElement)

        ' validate domain (checks for: xmlid presence abd uniq, if class is in ClassInfo)
        ValidateDomain(xelTORVIRIODataExchangeFormat, Me.InputClassInfos, Me.XmlIdName, choiIn, True)

        ' if TOBIS is available check which objects exist or not
        If Me.IsTobisEnabled Then
            ' init all Tobis stuff (getting domain Ids, mapping class names and IDs, and at last getting key fields)
            Me.InitTobisStuff(Me.InputClassInfos, Me.OutputClassInfos)

            ' check if hierarchy is valid for IN domain
            Me.CheckInTOBIS(Me.InputClassInfos, choiIn, Me.m_iInputDomainID)
        End If

        ' fix or remove errorneus objects
        Me.FixOrRemoveErrorObjects(Me.InputClassInfos, choiIn)

        ' do transformation
        xdocResult = ApplyConvertingTransform(xelTORVIRIODataExchangeFormat)

        ' validate new domain
        ' do not add to guid collection!!!
        ValidateDomain(xdocResult.DocumentElement, Me.OutputClassInfos, Me.XmlIdName, choiOut, False)

        ' if TOBIS is available check which objects exist or not
        If Me.IsTobisEnabled Then
            ' check if hierarchy is valid for OUT domain
            Me.CheckInTOBIS(Me.OutputClassInfos, choiOut, Me.m_iOutputDomainID)
        End If

        ' fix or remove errorneus objects
        Me.FixOrRemoveErrorObjects(Me.OutputClassInfos, choiOut)

        ' set attrs reflecting objects registry status
        SetRegistredAttributes(choiOut)

        ' replace old TORVIRIO code with new code
        xelTORVIRIODataExchangeFormat.ParentNode.ReplaceChild( _
                xdocInput.ImportNode(xdocResult.DocumentElement, True), _
                xelTORVIRIODataExchangeFormat)

        ' go through new domain, detect objects to be registered or aliased, create 
        ' TOBISAction element
        If Me.IsTobisEnabled AndAlso Me.IsObjectUpdateEnabled Then
            ' The list is driven only by input objects. Output objects are matched to them by
            ' XmlId, so the converting stylesheet must keep XmlId values for the pairing to work.
            BuildPostponedRegistList(xdocInput.DocumentElement, Me.InputClassInfos, choiIn, Me.OutputClassInfos, choiOut)
        End If

        Return xdocInput.DocumentElement
    End Function

    Public Property DBConvertedInfo4Node() As DBConvertedInfo
        Get
            Return Me.m_DBConvInfo
        End Get
        Set(ByVal Value As DBConvertedInfo)
            Me.m_DBConvInfo = Value
        End Set
    End Property

    ' reads XML from DOM element into XmlDocument
    Private Function ReadInputXML(ByVal xeIn As XmlElement) As XmlDocument
        Dim xdRes As New XmlDocument
        Dim sr As New System.IO.StringReader(xeIn.OuterXml)
        Dim xrs As New XmlReaderSettings
        Dim xtr As New XmlTextReader(sr)
        Dim xr As XmlReader
        Dim xs As Xml.Schema.XmlSchema

        ' set validation success
        Me.m_fValidSuccess = True

        ' prepare XmlReaderSettings 
        If Me.CheckSchema Then

            Using xtrSchema As New XmlTextReader(Me.SchemaFile)
                xs = Xml.Schema.XmlSchema.Read(xtrSchema, Nothing)
            End Using

            ' The schema file's own target namespace is replaced by the configured one before
            ' validation.
            xs.TargetNamespace = Me.TargetNamespace

            xrs.ValidationType = ValidationType.Schema
            xrs.Schemas.Add(xs)

            AddHandler xrs.ValidationEventHandler, AddressOf Me.ValidationCallBack

        Else
            xrs.ValidationType = ValidationType.None
        End If


        ' prepare XmlReader via factory method
        xr = XmlReader.Create(xtr, xrs)

        ' LOAD IT
        xdRes.Load(xr)

        ' Any validation event, warnings included, clears m_fValidSuccess. A document with only
        ' warnings therefore returns Nothing here; errors throw from the callback instead.
        Return CType(IIf(Me.m_fValidSuccess = True, xdRes, Nothing), XmlDocument)
    End Function

    ' callback used for validation of XML with schema
    Private Sub ValidationCallBack(ByVal oSender As Object, ByVal Args As System.Xml.Schema.ValidationEventArgs)
        Dim enumMsgType As Base.ILogWriter.MessageType
        Dim sMsg As String

        ' set validation result to false
        Me.m_fValidSuccess = False

        sMsg = String.Format(CultureInfo.CurrentCulture, _
                             "Schema validation: type: {0} message: {1}", _
                             Args.Severity, Args.Message)

        If Args.Severity = Xml.Schema.XmlSeverityType.Error Then
            enumMsgType = Base.ILogWriter.MessageType.ErrorMessage
        Else
            enumMsgType = Base.ILogWriter.MessageType.WarningMessage
        End If

        LogWrite(enumMsgType, MessageId.SchemaError, sMsg)

        ' Throwing inside the handler propagates out of XmlDocument.Load, which stops reading at
        ' the first error.
        If Args.Severity = Xml.Schema.XmlSeverityType.Error Then
            Throw New LanmelixException("XML does not passed validation.")
        End If
    End Sub

    ' checks Input XML to check domain correctness
    Private Sub ValidateDomain(ByVal xml As XmlElement, ByVal classInfos As ClassInfoCollection, _
                               ByVal xmlIdName As String, ByVal hobjectInfo As CompoundHObjInfo, _
                               ByVal checkGuidIsUniq As Boolean)
        ' Only HObject children of an HObject whose class has a TobisClassName are selected (see
        ' PrepClassCond). A missing XmlId, a missing GUID field or a duplicate XmlId throws. Id
        ' block problems only set the status and error number.
        Dim cls As ClassInfo
        Dim hoi As HobjectInfo
        Dim htIDs As Hashtable = Nothing
        Dim sGuid As String
        Dim enumStatus As Status
        Dim iErrorNumber As Integer
        Dim gkvdRes As GetKeyValuesReplyData
        Dim sClassName As String
        Dim sKey As String = ""
        Dim sXmlId As String = ""
        Dim xmlAtt As XmlAttribute
        Dim xelHO As XmlElement

        iErrorNumber = 0
        sGuid = ""

        ' collection all hobject nodes for classes in ClassInfo collection 
        ' eliminating possible left Torvirio membership tree

        ' Go thru collected HObjects, and if class is in Classinfos,
        ' get XmlId, and check if it is unique
        For Each xelHO In xml.SelectNodes("//" & "HObject/HObject[" & PrepClassCond(classInfos) & "]")

            ' get class name
            sClassName = xelHO.GetAttribute("Class")
            If classInfos.Contains(sClassName) Then
                ' get class info
                cls = classInfos(sClassName)

                ' get xml id
                Try
                    ' A NullReferenceException from the lookup is taken as a missing attribute; an
                    ' empty value is rejected as well.
                    sXmlId = Misc.GetXmlIdValue(xelHO, xmlIdName)
                    If sXmlId.Length = 0 Then
                        Throw New LanmelixException("XMLID is empty.")
                    End If
                Catch ex As NullReferenceException
                    ' there is not such attribute obviously
                    Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                          "Object of class '{0}' is missing '{1}' attribute.", _
                                                          sClassName, _
                                                          xmlIdName))
                End Try

                ' assume not registered
                enumStatus = Status.Unknown
                iErrorNumber = 0

                ' handle global identifier
                If cls.TobisClassName.Length = 0 Then
                    ' if tobis class name not specified GUID attribute is not required to be present
                    sGuid = ""
                Else
                    ' look for GUID attribute in object
                    xmlAtt = CType(xelHO.SelectSingleNode("ObjectAttr[@Name='" & cls.GlobalIdFieldName & "']/@Value"), XmlAttribute)
                    If xmlAtt IsNot Nothing Then
                        sGuid = xmlAtt.InnerText
                    Else
                        Throw New LanmelixException("There is no GUID field ('" & _
                                                cls.GlobalIdFieldName & _
                                                "') in XML. Probably because there is an error in DBConfig.")
                    End If
                End If

                ' handle pairs COMP_KEY/VALUE (id block)
                gkvdRes = Misc.GetKeyValuesCollection(xelHO, cls)
                ' An incomplete id block yields no key, so the object is never entered in
                ' htClasses and cannot clash with other objects.
                If gkvdRes.ErrorFieldsArray IsNot Nothing Then
                    enumStatus = Status.Erroneous
                    iErrorNumber = ErrorMasks.IncompleteIdBlock
                Else
                    sKey = Misc.MarshallKey(gkvdRes.Result)

                    ' check if id block is unique
                    ' - register object withing class, if needed
                    htIDs = CType(hobjectInfo.htClasses(sClassName), Hashtable)
                    If htIDs Is Nothing Then
                        htIDs = New Hashtable
                        hobjectInfo.htClasses.Add(sClassName, htIDs)
                    Else
                        ' The first object with a given key keeps Unknown status. Each later
                        ' object of the same class with that key is marked NonUniqueIdBlock.
                        ' Example: three objects of one class sharing key K give one Unknown and
                        ' two Erroneous entries.
                        If htIDs.Contains(sKey) Then
                            enumStatus = Status.Erroneous
                            iErrorNumber = ErrorMasks.NonUniqueIdBlock
                        End If
                    End If
                End If

                ' Only objects still Unknown are registered, so an erroneous object never becomes
                ' the reference for later duplicate checks. htIDs is the current class's table
                ' here, because a complete id block always sets it above.
                If enumStatus = Status.Unknown Then
                    ' register object in hashtable
                    htIDs.Add(sKey, sXmlId)
                End If

                ' create hobject and add it to collection
                hoi = New HobjectInfo(sClassName, sGuid, sXmlId, xelHO, _
                                      gkvdRes.Result, enumStatus, _
                                      iErrorNumber, False)
                If sGuid.Length <> 0 Then
                    ' GUIDs are collected only for the input domain and only with TOBIS enabled.
                    ' Collection.Add throws ArgumentException for a key already present, and its
                    ' keys compare case-insensitively, so two GUIDs that differ only in letter
                    ' case count as duplicates.
                    If checkGuidIsUniq AndAlso Me.IsTobisEnabled Then
                        Try
                            m_cGUIDs.Add(sGuid, sGuid)
                        Catch eArg As ArgumentException
                            ' The handler may mark the object Erroneous or clear its GUID before
                            ' it is added below.
                            HandleNonUniqueGuid(hoi, classInfos)
                        End Try
                    End If
                End If
                ' htIds stores the index the object gets in alObjs. A duplicate XmlId makes
                ' htIds.Add throw, which aborts the whole run.
                Try
                    hobjectInfo.alObjs.Add(hoi)
                    hobjectInfo.htIds.Add(sXmlId, hobjectInfo.alObjs.Count - 1)
                Catch eArg As ArgumentException
                    Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                          "Value of attribute '{0}' in object of class '{1}' is duplicated: '{2}'.", _
                                                          xmlIdName, _
                                                          sClassName, _
                                                          sXmlId))
                End Try
            End If
        Next
    End Sub

#Region "handlers for errors"

    ''' <summary>
    ''' Only Abort and Skip are valid. Skip leaves the object Erroneous, so FixOrRemoveErrorObjects
    ''' removes it with its children. Fix actions throw.
    ''' </summary>
    Private Sub HandleNullKey(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        Dim ht As New Hashtable
        Dim sMessage As String

        ' prepare message
        sMessage = String.Format(CultureInfo.CurrentCulture, _
                                 "One of key fields in object of class '{0}' is empty.", _
                                 ho.ClassName)

        ' log error
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.KeyEmpty, _
                 sMessage, _
                 ho, cis)

        ' prepare actions description
        ht.Add(ActionDispatcher.Action.Abort, "Abort")
        ht.Add(ActionDispatcher.Action.Skip, "Skip")


        ' set actions and resolve conflict
        Me.Actions.Context = New ContextForEvent(cis, ho, "", sMessage, ht)

        ' select flow according to action
        Select Case Me.Actions(EventIds.Ev.evNoKey.ToString)
            Case ActionDispatcher.Action.Abort
                Throw New LanmelixException(sMessage)
            Case ActionDispatcher.Action.Skip

            Case ActionDispatcher.Action.FixXml
                ' illegal actions
                ThrowInvActionException(EventIds.Ev.evNoKey)

            Case ActionDispatcher.Action.FixTobis
                ThrowInvActionException(EventIds.Ev.evNoKey)

            Case Else
                ThrowInvActionException(EventIds.Ev.evNoKey)

        End Select
    End Sub


    ''' <summary>
    ''' Same rules as HandleNullKey: Skip leaves the object Erroneous for removal, and fix actions
    ''' throw.
    ''' </summary>
    Private Sub HandleNonUniqueKey(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        Dim ht As New Hashtable
        Dim sMessage As String

        ' prepare message
        sMessage = String.Format(CultureInfo.CurrentCulture, _
                                 "Key in object of class '{0}' is not unique [domain: '{1}'].", _
                                 ho.ClassName, _
                                 ReturnDomainName(cis))

        ' log error
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.KeyDuplicated, _
                 sMessage, _
                 ho, cis)

        ' prepare actions description
        ht.Add(ActionDispatcher.Action.Abort, "Abort")
        ht.Add(ActionDispatcher.Action.Skip, "Skip")

        ' set actions and resolve conflict
        Me.Actions.Context = New ContextForEvent(cis, ho, "", sMessage, ht)

        ' select flow according to action
        Select Case Me.Actions(EventIds.Ev.evKeyNonUnique.ToString)
            Case ActionDispatcher.Action.Abort
                Throw New LanmelixException(sMessage)
            Case ActionDispatcher.Action.Skip

            Case ActionDispatcher.Action.FixXml
                ' illegal actions
                ThrowInvActionException(EventIds.Ev.evKeyNonUnique)

            Case ActionDispatcher.Action.FixTobis
                ThrowInvActionException(EventIds.Ev.evKeyNonUnique)

            Case Else
                ThrowInvActionException(EventIds.Ev.evKeyNonUnique)

        End Select
    End Sub

    ''' <summary>
    ''' Raised when the XML GUID is unknown to TOBIS but the id block matches a registered object,
    ''' whose GUID is in TobisGuid. Skip leaves the object Erroneous, so it is removed later.
    ''' </summary>
    Private Sub HandleErrGuid(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        Dim ht As New Hashtable
        Dim sMessage As String

        ' prepare message
        sMessage = String.Format(CultureInfo.CurrentCulture, _
                                 "GUID supplied in XML ('{0}') is not registered, but ID block for this object is [domain: '{1}'].", _
                                 ho.Guid, ReturnDomainName(cis))

        ' log error
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.WrongGuid, _
                 sMessage, ho, cis)

        ' prepare actions description
        ht.Add(ActionDispatcher.Action.Abort, "Abort")
        ht.Add(ActionDispatcher.Action.Skip, "Skip")
        ht.Add(ActionDispatcher.Action.FixXml, "Fix in XML")
        ht.Add(ActionDispatcher.Action.FixTobis, "Fix in TOBIS")

        ' set actions and resolve conflict
        Me.Actions.Context = New ContextForEvent(cis, ho, "", sMessage, ht)

        ' select flow according to action
        Select Case Me.Actions(EventIds.Ev.evErrGuid.ToString)
            Case ActionDispatcher.Action.Abort
                Throw New LanmelixException(sMessage)
            Case ActionDispatcher.Action.Skip

            Case ActionDispatcher.Action.FixXml
                ' try to fetch current GUID
                Me.FixGUID(ho, cis)

            Case ActionDispatcher.Action.FixTobis
                ' add GUID in TOBIS
                ' since current GUID maybe already registered (as ague current one must be an alias)
                ' set up GUID alias flag
                AddGUIDAlias(ho, cis)

            Case Else
                ThrowInvActionException(EventIds.Ev.evErrGuid)

        End Select
    End Sub

    ''' <summary>
    ''' Called from ValidateDomain before the object is added to the collections. Skip marks it
    ''' Erroneous, so it is removed and never checked in TOBIS. Fix in XML empties the GUID, leaving
    ''' the first occurrence as the only holder.
    ''' </summary>
    Private Sub HandleNonUniqueGuid(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        Dim ht As New Hashtable
        Dim sMessage As String

        ' prepare message
        sMessage = String.Format(CultureInfo.CurrentCulture, _
                                 "GUID '{0}' is not unique - already encountered in this XML.", ho.Guid)

        ' log error
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.GuidDuplicated, _
                 sMessage, ho, cis)

        ' prepare actions description
        ht.Add(ActionDispatcher.Action.Abort, "Abort")
        ht.Add(ActionDispatcher.Action.Skip, "Skip")
        ht.Add(ActionDispatcher.Action.FixXml, "Fix in XML")

        ' set actions and resolve conflict
        Me.Actions.Context = New ContextForEvent(cis, ho, "", sMessage, ht)

        ' select flow according to action
        Select Case Me.Actions(EventIds.Ev.evGuidNonUnique.ToString)
            Case ActionDispatcher.Action.Abort
                Throw New LanmelixException(sMessage)
            Case ActionDispatcher.Action.Skip
                ' Erroneous with NonUniqGuid gets the object removed and skipped by CheckInTOBIS.
                ho.Status = Status.Erroneous
                ho.ErrorNumber = ErrorMasks.NonUniqGuid
            Case ActionDispatcher.Action.FixXml
                Me.ClearGUID(ho, cis)

            Case ActionDispatcher.Action.FixTobis
                ThrowInvActionException(EventIds.Ev.evGuidNonUnique)

            Case Else
                ThrowInvActionException(EventIds.Ev.evGuidNonUnique)

        End Select
    End Sub

    ''' <summary>
    ''' Only the input domain gets a configurable action. For the output domain, the XML id block is
    ''' always overwritten from TOBIS, with no IdBlockFixed log entry. Parent fields that differ
    ''' abort the run in either case.
    ''' </summary>
    Private Sub HandleErrIdBlock(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        Dim ht As New Hashtable
        Dim sMessage As String

        ' prepare message
        sMessage = String.Format(CultureInfo.CurrentCulture, _
                                 "ID block supplied in XML for object with GUID '{0}' does not match one registered in TOBIS [domain: '{1}'].", _
                                 ho.Guid, ReturnDomainName(cis))

        ' log error
        If cis Is Me.InputClassInfos Then

            LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                     MessageId.WrongIdBlock, _
                     sMessage, ho, cis)

            ' prepare actions description
            ht.Add(ActionDispatcher.Action.Abort, "Abort")
            ht.Add(ActionDispatcher.Action.Skip, "Skip")
            ht.Add(ActionDispatcher.Action.FixXml, "Fix in XML")
            ht.Add(ActionDispatcher.Action.FixTobis, "Fix in TOBIS")

            ' set actions and resolve conflict
            Me.Actions.Context = New ContextForEvent(cis, ho, "", sMessage, ht)

            ' select flow according to action
            Select Case Me.Actions(EventIds.Ev.evErrIdBlock.ToString)
                Case ActionDispatcher.Action.Abort
                    Throw New LanmelixException(sMessage)
                Case ActionDispatcher.Action.Skip

                Case ActionDispatcher.Action.FixXml
                    ' change values of all fields missing or incorrect in xml
                    Me.FixIdBlockAccTobis(ho, cis, True)

                Case ActionDispatcher.Action.FixTobis
                    Me.FixIdBlockInTobis(ho, cis)

                Case Else
                    ThrowInvActionException(EventIds.Ev.evErrIdBlock)

            End Select
        Else
            ' replace XML with TOBIS in output
            Me.FixIdBlockAccTobis(ho, cis, False)

        End If
    End Sub
#End Region

#Region "fixers for erroneous situations"
    ' TOBIS does not contain GUID from XML, register it as alias to GUID's object
    ' has in Tobis
    Private Sub AddGUIDAlias(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        ' FixGUID with the alias flag rewrites the XML to the TOBIS GUID but keeps ho.Guid.
        ' BuildPostponedRegistList then sees Guid <> TobisGuid and writes a GUIDAlias attribute.
        Dim sLogMsg As String

        sLogMsg = "GUID '" & ho.Guid & _
                  "' for object '" & ho.ClassName & _
                  "' will be registered in TOBIS as an alias of GUID '" & ho.TobisGuid & "'."

        ' log that
        Me.FixGUID(ho, cis, True)

        ho.FixInTobis = True

        ' actually, it is not neccessary to fix it in TOBIS
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.TobisFixed, _
                 sLogMsg, _
                 ho, cis)
    End Sub

    ' replace GUID in XML with one currently in TOBIS
    ' - there could be more than one config section for GUID 
    '   in ClassInfo section, so code to handle this situation have to loop through them
    Private Sub FixGUID(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection, Optional ByVal fIsGUIDAlias As Boolean = False)
        Dim sGuidNameXml As String
        Dim sLogMsg As String = "GUID for object changed from '{0}' to " & _
                                "'{1}' according data in TOBIS."

        ' set fixed-in-xml status
        ho.Status = Status.Registered

        ' get GUID field name
        sGuidNameXml = cis(ho.ClassName).GlobalIdFieldName

        ' exchange GUID in xml
        Misc.ReplaceAttributeInHObj(ho.XmlHobject, _
                                      sGuidNameXml, _
                                      ho.TobisGuid)

        ' log it not in FixGUID since direct call to FixGUID can
        ' indicate only fix of object to xml consistency
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.GuidFixed, _
                 String.Format(CultureInfo.CurrentCulture, sLogMsg, ho.Guid, ho.TobisGuid), _
                 ho, cis)

        ' In alias mode ho.Guid keeps the XML value. The log above still shows the old and new
        ' values, because it reads ho.Guid before this point.
        If Not fIsGUIDAlias Then
            ho.Guid = ho.TobisGuid
        End If
    End Sub


    ' removes non-unique GUID from input xml 
    Private Sub ClearGUID(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        ' Runs during ValidateDomain, so CheckHObjInTOBIS later sees an empty GUID and can adopt
        ' one from TOBIS through the id block. The status is not changed here.
        Dim sGuidNameXml As String
        Dim sLogMsg As String = "GUID ('{0}') removed due to non-uniqueness."

        ' get GUID field name
        sGuidNameXml = cis(ho.ClassName).GlobalIdFieldName

        ' exchange GUID in xml
        Misc.ReplaceAttributeInHObj(ho.XmlHobject, sGuidNameXml, "")

        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.GuidCleared, _
                 String.Format(CultureInfo.CurrentCulture, sLogMsg, ho.Guid), _
                 ho, cis)

        ho.Guid = ""
    End Sub

    ' ho - being appropriated by Node HobjectInfo that describes object to be fixed
    ' bFix - being appropriated by do we change ID block in input XML or register it 
    '        in TOBIS
    '
    ' In case Fix in output update object
    Private Sub FixIdBlockAccTobis(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection, ByVal fReport As Boolean)
        ' collections to put new value with at (for Xml)
        Dim cKeyValues As New Collection
        ' The status is set to Registered before the checks; a parent-field conflict aborts the
        ' run anyway. Every id block field must exist in TobisIdBlock under the t prefix. After
        ' the rewrite, the id block collection is reread from the XML, so the HobjectInfo matches
        ' the new attributes.
        Dim deIdField As DictionaryEntry
        Dim idField As String
        Dim sLogMsg As String = "ID block for object with GUID '{0}' changed " & _
                                "according data in TOBIS."
        Dim sErrLogMsg As String = "ID block cannot be fixed because it " & _
                                   "differs on parent object level: field '{0}'."

        ' set fixed-in-xml status
        ho.Status = Status.Registered

        ' local for fetching object identity
        Dim sTobisKeyValue, sTessKeyValue As String

        ' get id fields in class info
        For Each deIdField In cis(ho.ClassName).IdBlockFields
            ' get id field name
            idField = CType(deIdField.Key, String)

            ' A value of "." marks the object's own field, which takes the TOBIS value. Any other
            ' field refers to a parent object and must already equal TOBIS, or the run aborts.
            ' Example: own field "A1" against TOBIS "A2" becomes "A2"; a parent field "S1" against
            ' "S2" throws.
            sTessKeyValue = CType(deIdField.Value, String)
            ' get key value in tobis
            sTobisKeyValue = ho.TobisIdBlock.SelectSingleNode("t:" & idField, Me.m_nsm).InnerText

            ' if there is an conflict because of parent object id field
            ' it cannot be fix in neither input or output
            ' throw an exception (process abort)
            If (Not sTessKeyValue = ".") And _
                sTobisKeyValue <> ho.IdBlockValuesCollection(idField) Then
                LogWrite(Base.ILogWriter.MessageType.ErrorMessage, _
                         MessageId.IdBlockCanNotBeFixed, _
                         String.Format(CultureInfo.CurrentCulture, sErrLogMsg, idField), _
                         ho, cis)
                Throw New LanmelixException("Cannot fix ID block (see log for details).")
            Else
                ' in all other cases: add new key to collection
                cKeyValues.Add(sTobisKeyValue, idField)
            End If
        Next

        ' replace ID fields
        Me.ReplaceKeyInXML(ho, cis, cKeyValues)

        ' update hobject id block
        ho.SetIdBlockCollection(Misc.GetKeyValuesCollection(ho.XmlHobject, cis(ho.ClassName)).Result)

        ' log message for the above
        If fReport Then
            LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                     MessageId.IdBlockFixed, _
                     String.Format(CultureInfo.CurrentCulture, sLogMsg, ho.TobisGuid), _
                     ho, cis)
        End If
    End Sub

    ' replace id block in output TOBIS with one coming from input
    ' currently tobis_update_record() does to Tobis_Object_Data table, not to table 
    ' Tobis_Object_ID_Block (see Tables-structure.doc for TOBIS), that why change
    ' is done via update_record()
    Private Sub FixIdBlockInTobis(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection)
        ' Only the in-memory TobisIdBlock changes; TOBIS itself is not called here. FixInTobis
        ' makes BuildPostponedRegistList emit this id block for a later update.
        Dim deIdField As DictionaryEntry
        Dim idField As String

        Dim sLogMsg As String = "ID block for object with GUID '{0}' submitted " & _
                                "to be fixed in TOBIS [domain: '{1}']."

        ' set fixed-in-tobis status
        ho.Status = Status.Registered

        ' get id fields in class info
        For Each deIdField In cis(ho.ClassName).IdBlockFields
            ' get id field name
            idField = CType(deIdField.Key, String)

            ' replace data in TOBIS
            ho.TobisIdBlock.SelectSingleNode("t:" & idField, Me.m_nsm).InnerText = _
                CType(ho.IdBlockValuesCollection(idField), String)

        Next

        ho.FixInTobis = True

        ' log message
        LogWrite(Base.ILogWriter.MessageType.WarningMessage, _
                 MessageId.SubmitToAlterTobis, _
                  String.Format(CultureInfo.CurrentCulture, sLogMsg, ho.Guid, ReturnDomainName(cis)), _
                  ho, cis)
    End Sub

#End Region

#Region "handler for object fix/remove"
    ' replaces key in xml with collection supplied
    Private Shared Sub ReplaceKeyInXML(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection, ByVal cNewValues As Collection)
        ' concrete implementation of the above function
        Misc.ReplaceKeyInXml(ho.XmlHobject, ho.IdBlockValuesCollection, ho.ClassName, cis(ho.ClassName), cNewValues)
    End Sub
#End Region

#Region "clean-up"
    ' function removes error objects from XML and compound data structure
    Private Sub FixOrRemoveErrorObjects(ByVal cis As ClassInfoCollection, _
                                        ByVal choi As CompoundHObjInfo)
        Dim ho As HobjectInfo
        Dim sXmlId As String
        Dim alErrObjXmlIds As ArrayList
        Dim sLogMsg As String
        Dim cisSpec As ClassInfoCollection

        ' handling error objects
        ' for every error object detect cause of the error  and act
        For Each ho In choi.alObjs
            ' Handlers can change the status (fixes set Registered), so the removal pass must run
            ' only after all of them. Each mask is tested on its own.
            If ho.Status = Status.Erroneous Then
                If ho.IsError(ErrorMasks.BadGuid) Then
                    Me.HandleErrGuid(ho, cis)
                End If
                If ho.IsError(ErrorMasks.BadIdBlock) Then
                    Me.HandleErrIdBlock(ho, cis)
                End If
                If ho.IsError(ErrorMasks.NonUniqueIdBlock) Then
                    Me.HandleNonUniqueKey(ho, cis)
                End If
                If ho.IsError(ErrorMasks.IncompleteIdBlock) Then
                    Me.HandleNullKey(ho, cis)
                End If
            End If
        Next

        ' removing error objects from XML
        alErrObjXmlIds = New ArrayList
        ' RemoveHobject gets class infos whose id block is the XmlId alone, so objects are
        ' identified by XmlId during removal.
        cisSpec = Me.PrepareSpecClassInfos(cis)
        For Each ho In choi.alObjs
            If ho.Status = Status.Erroneous Or _
               ho.Status = Status.Skipped Then
                ' An object that is already detached is not removed or logged again, but its XmlId
                ' is still collected.
                If ho.XmlHobject.ParentNode IsNot Nothing Then
                    Misc.RemoveHobject(ho.XmlHobject, cisSpec)

                    ' log that
                    sLogMsg = "Object (and all its children) was skipped."
                    LogWrite(Base.ILogWriter.MessageType.InfoMessage, _
                             MessageId.ObjectSkipped, _
                             sLogMsg, ho, cis)
                End If
                alErrObjXmlIds.Add(ho.XmlId)
            End If
        Next

        ' removing entries in all data structures
        For Each sXmlId In alErrObjXmlIds
            ' Entries are dropped after the enumeration, because alObjs and htIds must not change
            ' while For Each runs over alObjs.
            choi.alObjs.Remove(choi.htIds.Item(sXmlId))
            choi.htIds.Remove(sXmlId)
        Next
    End Sub

    ' copy original ClassInfos and change ID block fields to only one field
    ' with xml_id as its name. Needed to create valid XML (using W3C Schema)
    Private Function PrepareSpecClassInfos(ByVal cisOrig As ClassInfoCollection) As ClassInfoCollection
        ' Works on a copy, so the node's configured class infos keep their real id blocks. Every
        ' class gets the single field XmlIdName with value ".".
        Dim htIdBlockFields As New Hashtable
        Dim cis As ClassInfoCollection
        Dim ci As ClassInfo

        cis = New ClassInfoCollection(cisOrig)

        ' prepare new id block fields
        htIdBlockFields.Add(Me.XmlIdName, ".")

        For Each ci In cis
            ci.SetIdBlockFieldsCollection(htIdBlockFields)
        Next

        Return cis
    End Function
#End Region

#Region "Checking in TOBIS"

    ' checks if objects are in TOBIS
    Private Sub CheckInTOBIS(ByVal cis As ClassInfoCollection, ByVal choi As CompoundHObjInfo, _
                             ByVal iDomainId As Int32)
        Dim ho As HobjectInfo

        ' Erroneous objects are not looked up, which covers incomplete or duplicate id blocks and
        ' GUIDs marked for skipping.
        For Each ho In choi.alObjs
            ' check if object has errors that prevent checking in tobis
            If ho.Status <> Status.Erroneous Then
                CheckHObjInTOBIS(ho, cis, iDomainId)
            End If
        Next
    End Sub

    ' checks hobject if it reside in TOBIS
    Private Sub CheckHObjInTOBIS(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection, ByVal iDomainId As Int32)
        ' Lookup order matters. The GUID lookup comes first, and if it finds the object, the
        ' status depends only on the id block comparison. Otherwise the id block lookup runs: no
        ' match gives NotRegistered, a match with no XML GUID adopts the TOBIS GUID, and a match
        ' with a different XML GUID gives BadGuid.
        Dim sTobisGuid As String
        Dim xelIDBlock As XmlElement = Nothing
        Dim xelObjDesc As XmlElement

        ' create our own id block element
        ' only if tobis doesn't find the object by
        ' id block search, then in non-conflictive situation
        ' use this id block to go to GUID for current type
        ' Currently tobis server *.asmx returns some MS info as an inner html content
        ' no fault during validating then (XmlIssue with level 7). In meantime
        ' workaround is to first try to find GUID, failing this passing own-producted
        ' id block to look for guid
        If Not ho.IsError(ErrorMasks.IncompleteIdBlock) Then
            ' No IDBlock is built for an incomplete id block. The early return further down keeps
            ' Nothing from reaching the lookup.
            xelIDBlock = CreateIDBlock(ho, cis)
        End If

        ' call tobis for GUID search
        ' if object has GUID try to find object with it
        If ho.Guid.Length <> 0 Then
            xelObjDesc = Me.TOBIS_RetrieveIDBlock(ho.Guid, ho.ClassName, cis, iDomainId)
            If xelObjDesc IsNot Nothing Then
                ho.TobisIdBlock = xelObjDesc
                ' Setting TobisGuid equal to Guid means the later alias test sees no difference.
                ho.TobisGuid = ho.Guid
                If Me.CompareIDBlocks(ho, cis) Then
                    ho.Status = Status.Registered
                Else
                    ho.Status = Status.Erroneous
                    ho.ErrorNumber = ErrorMasks.BadIdBlock
                End If

                Return
            End If

        End If

        ' try to find id block in tobis
        ' but don't do this if there is non-unique id block (there are at least 2 objects with same id block
        ' since lookup is done via the same key that is in database => last objects in set will overwrite
        ' data of all the rest)
        If ho.IsError(ErrorMasks.NonUniqueIdBlock Or ErrorMasks.IncompleteIdBlock) Then
            Return
        End If

        sTobisGuid = TOBIS_RetrieveGUID(xelIDBlock, ho.ClassName, cis, iDomainId)
        ' compare results
        If sTobisGuid = "" Then
            ho.Status = Status.NotRegistered
            ho.TobisGuid = ""
        Else
            ho.TobisGuid = sTobisGuid
            If ho.Guid.Length = 0 Then
                Me.FixGUID(ho, cis)
            Else
                ho.Status = Status.Erroneous
                ho.ErrorNumber = ErrorMasks.BadGuid
            End If
        End If
    End Sub

    ' compares Id block from TOBIS with one from XML
    Private Function CompareIDBlocks(ByVal ho As HobjectInfo, _
                              ByVal cis As ClassInfoCollection) As Boolean
        Dim xnTobisKeyValue As XmlElement
        Dim sIdField As String

        If ho.TobisIdBlock Is Nothing Then
            Return False
        End If

        ' compare all fields in Id blocks
        For Each sIdField In cis(ho.ClassName).IdBlockFields.Keys

            xnTobisKeyValue = CType(ho.TobisIdBlock.SelectSingleNode("t:" & sIdField, Me.m_nsm), XmlElement)

            ' A field missing from TOBIS's block is a configuration error and throws, rather than
            ' counting as a mismatch.
            If xnTobisKeyValue Is Nothing Then
                Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                      "Invalid TOBIS configuration: field '{0}' not defined as ID block field for class '{1}'.", _
                                                      sIdField, cis.Item(ho.ClassName).TobisClassName))
            Else
                If ho.IdBlockValuesCollection.Item(sIdField) <> xnTobisKeyValue.InnerText Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ' call TobisProxy method, handles exceptions and deals with result, 
    ' returns XmlElement containing complete Object_Description element from XML given by TOBIS
    Private Function TOBIS_RetrieveIDBlock(ByVal sGUID As String, ByVal sClassName As String, ByVal cis As ClassInfoCollection, ByVal iDomainId As Int32) As XmlElement
        Dim rres As RequestResultWithXml
        Dim sClsNameTObis, sClsNameInTobis As String

        ' call tobis and get result
        rres = Me.m_TOBISProxy.RetrieveIdBlock(sGUID, iDomainId)

        ' Result codes 29 and 5 are treated as no object for this GUID. Returning Nothing makes
        ' the caller fall back to the id block lookup. Any other nonzero code throws.
        If rres.ResultCode = 29 Or _
           rres.ResultCode = 5 Then
            Return Nothing
        Else
            If rres.ResultCode <> 0 Then
                Throw New LanmelixException("RetrieveIDBlock: " & ControlChars.NewLine & "   result_code=" & rres.ResultCode & ControlChars.NewLine & _
                                        "   error_message='" & rres.ErrorMessage & "'")
            End If
        End If

        ' check if result class equals class from input xml
        sClsNameInTobis = rres.Xml.GetAttribute("object_class_name")

        sClsNameTObis = cis(sClassName).TobisClassName
        ' The class names are compared case-insensitively. A GUID registered under a different
        ' class aborts the run instead of being treated as not found.
        If String.Compare(sClsNameTObis, sClsNameInTobis, True, CultureInfo.CurrentCulture) <> 0 Then
            Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                            "RetrieveIDBlock: " & "{0}" & _
                                            "   Returned obj. class ('{1}') does not match given obj. class ('{2}')", _
                                            ControlChars.NewLine, sClsNameInTobis, sClassName))
        End If

        ' return id block element (currently fac method of Io.Xml)
        Return CType(rres.Xml.SelectSingleNode("//t:IDBlock", Me.m_nsm), XmlElement)
    End Function


    ' TOBIS math query, handles exceptions and returns results only for "1
    ' method call actually rturns also ObjClass and ErrMasks, but these are not used here, so
    ' do not take them
    Private Function TOBIS_RetrieveGUID(ByVal xeIdBlock As XmlElement, ByVal sClassName As String, ByVal cis As ClassInfoCollection, ByVal iDomainID As Int32) As String
        ' Returns "" only for result code 14, or when the reply has no GUID attribute, because
        ' GetAttribute gives "" for a missing attribute. Callers read "" as not registered. Any
        ' other nonzero code throws.
        Dim rres As RequestResultWithXml

        ' call tobis and get result
        rres = Me.m_TOBISProxy.RetrieveGuid(xeIdBlock, cis(sClassName).TobisClassId, iDomainID)

        ' checking what was result: if tobis finds nothing then its NonError result for us,
        ' it is indicated also by nonzero rres, so let it be the first check, if yes
        ' indicate that object is not registered and go out
        If rres.ResultCode = 14 Then
            Return ""
        End If
        ' if this is null then method is successful and we can go further
        If rres.ResultCode <> 0 Then
            Throw New LanmelixException("RetrieveGUID: " & ControlChars.NewLine & "   result_code=" & rres.ResultCode & ControlChars.NewLine & _
                                    "   error_message='" & rres.ErrorMessage & "'" & ControlChars.NewLine)
        End If

        ' now fetch result
        Return rres.Xml.GetAttribute("GUID")
    End Function


#End Region

#Region "Tobis init and fill data"
    ' inits variables in class used in tobis communication
    Private Sub InitTobisStuff(ByVal cisIn As ClassInfoCollection, ByVal cisOut As ClassInfoCollection)
        ' Runs on every ProcessRaw with TOBIS enabled, so domain ids and class ids are refreshed
        ' each run. Only GetDomainId is wrapped; exceptions from later calls propagate unchanged.
        Dim cis As ClassInfoCollection
        Dim iDomainID As Int32
        Dim rresTmp As RequestResultWithId
        Dim rresTmpWithXml As RequestResultWithXml
        Dim sDomain As String
        Dim xmlOcs As XmlElement
        Dim xe As XmlElement
        Dim e As Exception

        For Each sDomain In New String() {Me.m_sInputDomain, Me.m_sOutputDomain}

            ' call Tobis function
            ' - get domain Ids
            Try
                rresTmp = Me.m_TOBISProxy.GetDomainId(sDomain)
            Catch e

                ' if server is not up we get an Exception
                Throw New LanmelixException("Cannot communicate with TOBIS server.", e)
            End Try

            ' result code must indicate no error
            If rresTmp.ResultCode <> 0 Then
                Throw New LanmelixException("GetDomainId: " & ControlChars.NewLine & "   result_code=" & rresTmp.ResultCode & ControlChars.NewLine & _
                                        "   error_message='" & rresTmp.ErrorMessage & "'" & ControlChars.NewLine)
            End If

            iDomainID = rresTmp.Id
            rresTmp = Nothing

            ' - get object classes and map them to object class Ids
            ' get list of object classes
            rresTmpWithXml = Me.m_TOBISProxy.GetObjectClasses(iDomainID, False, False)
            If rresTmpWithXml.ResultCode <> 0 Then
                Throw New LanmelixException("GetObjectClasses: " & ControlChars.NewLine & "   result_code=" & rresTmpWithXml.ResultCode & ControlChars.NewLine & _
                                        "   error_message='" & rresTmpWithXml.ErrorMessage & "'" & ControlChars.NewLine)
            End If

            ' assigning data to class members and class info collections
            If sDomain = Me.m_sInputDomain Then
                Me.m_iInputDomainID = iDomainID
                cis = cisIn
            Else
                Me.m_iOutputDomainID = iDomainID
                cis = cisOut
            End If

            ' reading object class id from response
            xmlOcs = rresTmpWithXml.Xml
            For Each xe In xmlOcs.SelectNodes("//object_class")
                ' obj_class_id must convert to Int32, or the conversion throws.
                cis.SetClassId(xe.GetAttribute("obj_class_name"), CType(xe.GetAttribute("obj_class_id"), Int32))
            Next
        Next
    End Sub
#End Region

#Region "Postponed Register/Alias registration"
    ' goes thru data set and makes list of objects that are to be either aliases or being registered
    ' during post-process phase
    ' result is creation of TOBISAction element with required action in it
    Private Sub BuildPostponedRegistList(ByVal xeStart As XmlElement, ByVal cisIn As ClassInfoCollection, ByVal choiIn As CompoundHObjInfo, _
                                         ByVal cisOut As ClassInfoCollection, ByVal choiOut As CompoundHObjInfo)
        ' An Object element is written when the input or output object is NotRegistered or flagged
        ' FixInTobis. The GUID is taken from the input object, else from the output object.
        ' Example: input Registered and output NotRegistered gives an Object with only the output
        ' id block.
        Dim hoiIn As HobjectInfo
        Dim hoiOut As HobjectInfo = Nothing
        Dim xdocMain As XmlDocument
        Dim xelTo As XmlElement
        Dim xelRet As XmlElement

        Dim fFixInTobisIn, fFixInTobisOut As Boolean
        Dim fIsNotReged4Out, fIsNotReged4In As Boolean
        Dim sGuid As String

        ' create XmlDocument
        xdocMain = xeStart.OwnerDocument
        ' create TOBISAction element
        xelTo = xdocMain.CreateElement("TOBISActions")
        ' loop through infos until end of either of collections reached
        For Each hoiIn In choiIn.alObjs
            fFixInTobisIn = hoiIn.FixInTobis
            fIsNotReged4In = hoiIn.Status = Status.NotRegistered
            ' An input object with no output counterpart contributes only its own side.
            If choiOut.htIds.Contains(hoiIn.XmlId) Then
                ' get ho from output
                hoiOut = CType(choiOut.alObjs.Item(CType(choiOut.htIds.Item(hoiIn.XmlId), Int32)), HobjectInfo)
                fIsNotReged4Out = hoiOut.Status = Status.NotRegistered
                fFixInTobisOut = hoiOut.FixInTobis
            Else
                ' no ho info in output
                hoiOut = Nothing
                fIsNotReged4Out = False
                fFixInTobisOut = False
            End If

            ' if there is something to action with create XML
            If fIsNotReged4In Or fIsNotReged4Out Or _
               fFixInTobisIn Or fFixInTobisOut Then
                ' create Object element
                xelRet = xdocMain.CreateElement("Object")
                ' set XmlId attribute
                xelRet.SetAttribute("XMLID", hoiIn.XmlId)

                ' set GUID attribute
                sGuid = ""
                If hoiIn.Guid.Length <> 0 Then
                    sGuid = hoiIn.Guid
                ElseIf hoiOut IsNot Nothing Then
                    If hoiOut.Guid.Length <> 0 Then
                        sGuid = hoiOut.Guid
                    End If
                End If

                If sGuid.Length <> 0 Then
                    xelRet.SetAttribute("GUID", sGuid)
                End If

                ' if GUID was fixed it the XML then generate GUIDAlias info
                If hoiIn.FixInTobis And (hoiIn.Guid <> hoiIn.TobisGuid) Then
                    xelRet.SetAttribute("GUID", hoiIn.TobisGuid)
                    xelRet.SetAttribute("GUIDAlias", hoiIn.Guid)
                End If

                ' if object is not registered in the domain create Action
                ' in his id block
                If fIsNotReged4In Or fFixInTobisIn Then
                    Me.BuildPostponedRegistListIdBlock(xelRet, hoiIn, cisIn, Me.m_sInputDomain, False, fFixInTobisIn)
                End If

                ' if object is not registered in the domain create Action
                ' in his id block
                If fIsNotReged4Out Or fFixInTobisOut Then
                    Me.BuildPostponedRegistListIdBlock(xelRet, hoiOut, cisOut, Me.m_sOutputDomain, True, fFixInTobisOut)
                End If
                xelTo.AppendChild(xelRet)
            End If
        Next

        ' TOBISActions is appended even when it holds no Object elements.
        xeStart.AppendChild(xelTo)
    End Sub

    ' called by BuildPostponedRegistList as a worker on TOBISAction element
    ' - creates IDBlock under Object element that is given as a parameter
    Private Shared Sub BuildPostponedRegistListIdBlock(ByVal xeObject As XmlElement, ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection, ByVal sDomain As String, ByVal fOut As Boolean, ByVal fFixInTOBIS As Boolean)
        Misc.BuildPostponedRegisteredListIdBlock(xeObject, ho.ClassName, ho.IdBlockValuesCollection, cis, sDomain, fOut, fFixInTOBIS)
    End Sub

    ' creates ID block element of xml, given class and id block values
    Private Shared Function CreateIDBlock(ByVal ho As HobjectInfo, ByVal cis As ClassInfoCollection) As XmlElement
        ' Elements use the TOBIS namespace bound to the t prefix in m_nsm, so lookups on them
        ' match. Field order follows the Hashtable keys, not the configuration order.
        Dim sCurrentIDKey As String
        Dim sIDBlockElementValue As String
        Dim xdocResult As New XmlDocument
        Dim xelIDBlock As XmlElement
        Dim xelKey As XmlElement

        ' create Id block element
        xelIDBlock = CType(xdocResult.AppendChild(xdocResult.CreateElement("IDBlock", "http://Torvirio/TOBIS")), XmlElement)

        ' create id block keys
        For Each sCurrentIDKey In cis(ho.ClassName).IdBlockFields.Keys

            ' get current sub-element value
            xelKey = xdocResult.CreateElement(sCurrentIDKey, "http://Torvirio/TOBIS")

            ' get value and set it in inner text
            sIDBlockElementValue = CType(ho.IdBlockValuesCollection(sCurrentIDKey), String)
            xelKey.InnerText = sIDBlockElementValue

            ' append element to Id block
            xelIDBlock.AppendChild(xelKey)

        Next
        Return xelIDBlock
    End Function
#End Region

#Region "Miscelaneous"

    Private Shared Sub ThrowInvActionException(ByVal EvId As EventIds.Ev)
        Throw New LanmelixException(String.Format( _
                                  CultureInfo.CurrentCulture, _
                                  "Supplied action not valid for '{0}' event.", _
                                  EvId.ToString))
    End Sub

    ' function prepare part of xpath condition (given class info collection)
    ' so to select only object of given class
    Private Shared Function PrepClassCond(ByVal cis As ClassInfoCollection) As String
        ' Example: classes A and B with a TobisClassName and C without give "@Class='A' or
        ' @Class='B'". Objects of C are then never selected by ValidateDomain.
        Dim sCond As String = ""
        Dim ci As ClassInfo

        For Each ci In cis
            If ci.TobisClassName.Length <> 0 Then
                If sCond <> "" Then
                    sCond = sCond & " or "
                End If
                sCond = sCond & "@Class='" & ci.ClassName & "'"
            End If
        Next
        Return sCond
    End Function

    ' assumes Input XML as xmlDocument creted from XmlElement
    ' transformation is performed at Document Element of given XmlDocument
    ' result returned as XmlDocument
    Private Function ApplyConvertingTransform(ByVal xeIn As XmlElement) As XmlDocument
        Dim xdRes As New XmlDocument
        Dim xdMemory As New XmlDocument
        Dim gg As New GuidGenerator
        Dim al As XsltArgumentList
        Dim sbResultXML As StringBuilder
        Dim xwrtrResult As XmlWriter
        Dim xpathdoc As XPathDocument
        Dim xnr As XmlNodeReader

        al = New XsltArgumentList
        ' move xeIn to the new document (node imprt should be done, or else we get exception of
        ' a DOMDocument passed a DOMNode that originated in another document.
        xdMemory.AppendChild(xdMemory.ImportNode(xeIn, True))

        ' add methods nesessary to transformation (defined in separate script)
        xnr = New XmlNodeReader(xdMemory)
        xpathdoc = New XPathDocument(xnr)
        ' The generated stylesheet reaches GuidGenerator through this namespace URI, so both sides
        ' must use the same URI. A new generator is created for each call.
        al.AddExtensionObject("http://torvirio.com/namespaces/xsl-lanmelix-supp-script", gg)

        ' do transform
        sbResultXML = New StringBuilder
        xwrtrResult = XmlWriter.Create(sbResultXML)
        m_xsltDest.Transform(xpathdoc, al, xwrtrResult)

        ' The result is reparsed into its own document, which is why ProcessRaw must import it
        ' before replacing the input element.
        xdRes.LoadXml(sbResultXML.ToString)
        Return xdRes
    End Function

    ' currently example loggin
    Private Sub LogWrite(ByVal messageType As Base.ILogWriter.MessageType, ByVal messageId As MessageId,
                         ByVal message As String, Optional ho As HobjectInfo = Nothing,
                         Optional cis As ClassInfoCollection = Nothing)
        If ho Is Nothing Then
            Misc.LogHobject(Me.Logger, Me.NodeName, Me.XmlIdName, messageType, messageId.ToString, message)
        Else
            Misc.LogHobject(Me.Logger, Me.NodeName, Me.XmlIdName, messageType, messageId.ToString, message, ho.XmlHobject, cis)
        End If
    End Sub


#End Region

#Region "Postlogic"
    ' set attribute TStat to elements providing information
    ' about registry and existence status of object
    Private Shared Sub SetRegistredAttributes(ByVal choi As CompoundHObjInfo)
        Dim hoi As HobjectInfo
        Dim sAttValue As String = ""

        ' go thru infos
        For Each hoi In choi.alObjs
            ' set att value according to infos data
            Select Case hoi.Status
                Case Status.Erroneous
                    sAttValue = "err"

                Case Status.NotRegistered
                    sAttValue = "not"

                Case Status.Registered
                    sAttValue = "reg"

                Case Status.Skipped
                    sAttValue = "ski"

                Case Status.Unknown
                    sAttValue = "unk"

            End Select

            ' setting attribute
            hoi.XmlHobject.SetAttribute("TStat", sAttValue)
        Next
    End Sub
#End Region

#Region "Mode and state check"
    ' Checks if all conditions are present  for TOBIS call
    Private Function IsTobisEnabled() As Boolean
        Dim fEnable As Boolean = (Me.m_TOBISProxy IsNot Nothing)

        ' if yes, check in context
        If fEnable And Me.ContextElement IsNot Nothing Then
            fEnable = False
            ' If the context lookup or the conversion fails, the result stays False from the line
            ' above. A missing TobisAvailable property therefore disables TOBIS for the run even
            ' when a proxy exists.
            On Error Resume Next
            fEnable = CType(Misc.GetPropertyInContext(Me.ContextElement.OwnerDocument, "TobisAvailable"), Boolean)

        End If

        Return fEnable
    End Function

    ' returns value of update flag (if existing domain objects can be updated)
    Private Function IsObjectUpdateEnabled() As Boolean
        Dim fUpd As Boolean = Me.m_fUpdateObjects

        ' if yes, check in context
        If Me.ContextElement IsNot Nothing Then

            ' Unlike IsTobisEnabled, a failed lookup here keeps the configured m_fUpdateObjects
            ' value.
            On Error Resume Next
            fUpd = CType(Misc.GetPropertyInContext(Me.ContextElement.OwnerDocument, "UpdateObjects"), Boolean)

        End If

        Return fUpd
    End Function

#End Region

#Region "Api Rest"


    ' returns proper domain name
    Private Function ReturnDomainName(ByVal cis As ClassInfoCollection) As String
        ' Matching is by reference, so any other collection, such as a copy from
        ' PrepareSpecClassInfos, yields "*".
        If cis Is Me.InputClassInfos Then
            Return m_sInputDomain
        ElseIf cis Is Me.OutputClassInfos Then
            Return m_sOutputDomain
        End If

        Return "*"
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The proxy is disposed only when disposing is True, and repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.m_TOBISProxy IsNot Nothing Then
                    Me.m_TOBISProxy.Dispose()
                End If

            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
