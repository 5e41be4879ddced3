Imports Torvirio.Lanmelix.Base
Imports TSLDBTreeDef
Imports DalriLio
Imports VBA
Imports System.Globalization
Imports System.Xml

Partial Public Class MatchingNode
    Inherits ProcessingNode
    Implements IDisposable

#Region "Constants"
#End Region 'Constants

#Region "Events"
    ''' <summary>
    ''' Raised by CallForEventForMatchedObjects when several database objects match by fields; a
    ''' handler chooses one by assigning the Hobject property during the synchronous RaiseEvent,
    ''' otherwise matching throws.
    ''' </summary>
    Public Event AskMatchObj As EventHandler(Of AskMatchedObjectEventArgs)
#End Region 'Events

#Region "Private fields"
    ''' <summary>
    ''' Created and initialized by InitDB, released and set to Nothing by UnInitDB; InitDB reuses it
    ''' while the ini file name and user name are unchanged.
    ''' </summary>
    Private m_HDocObj As Hdoc
    ''' <summary>
    ''' Both credentials come from GetPasswordForHdoc in InitConfig; an empty user name aborts
    ''' configuration, while an empty password is accepted.
    ''' </summary>
    Private m_sUser As String
    Private m_sPass As String
    ''' <summary>
    ''' Read from the HDocDB section's IniFile attribute; InitDB compares it with the connection's
    ''' IniFileName to decide whether reconnection is needed.
    ''' </summary>
    Private m_sIniFileName As String
    ''' <summary>
    ''' Root HDocDatabase element of the output document that ProcessRaw rebuilds on every run;
    ''' DoMatching appends database objects into its Hierarchy child, so ProcessRaw must have run
    ''' before DoMatching.
    ''' </summary>
    Private m_xeHDocXML As XmlElement
    ''' <summary>
    ''' Wraps the HDocDatabase element of the document ProcessRaw works on; DoMatching reads the
    ''' hierarchy name from it, so it must be set before DoMatching runs.
    ''' </summary>
    Private m_hoInputXML As HobjectXml

    Private m_xt As Xsl.XslCompiledTransform    'used for postprocessing
    ''' <summary>
    ''' Value of the XSL attribute from the configuration, kept next to the stylesheet loaded from
    ''' it.
    ''' </summary>
    Private m_xslName As String
    ''' <summary>
    ''' Name of the document attribute holding the time stamp; every XmlComparer created here
    ''' receives it, and InitConfig rejects an empty value.
    ''' </summary>
    Private m_sDocDateField As String
    ''' <summary>
    ''' Built from the CrossDomainInfo configuration; it drives class relations (GetParent,
    ''' ParentIndex), the input/output name mapping and the root class used by ProcessRaw.
    ''' </summary>
    Private m_DBConvInfo As DBConvertedInfo
    ''' <summary>
    ''' Configured default for whether differing objects become "upd"; InitConfig overwrites it, and
    ''' IsObjectUpdateEnabled may override it per call from the context.
    ''' </summary>
    Private m_fUpdateObjects As Boolean = True
    ''' <summary>
    ''' TOBISActions element inside the document being processed; ProcessRaw and DoMatching clear it
    ''' and InitTOBISActions locates or creates it, and FixTobisActions does nothing while it is
    ''' Nothing.
    ''' </summary>
    Private m_xeFixInTOBIS As XmlElement
    ''' <summary>
    ''' Maps class name to an ArrayList of field names used for matching by fields; it stays Nothing
    ''' when ExtraMatchFields is absent or Apply is "0", which turns off the match-by-fields step in
    ''' MatchObj.
    ''' </summary>
    Private m_htMatchFields As Hashtable
    ''' <summary>
    ''' True only when ExtraMatchFields builds its table from ID-block fields rather than from
    ''' explicit Object/ObjectAttr lists.
    ''' </summary>
    Private m_fUseIDBlock As Boolean
    ''' <summary>
    ''' Class information loaded from the ClassInfo attribute of ExtraMatchFields; used only to read
    ''' ID-block fields while building m_htMatchFields.
    ''' </summary>
    Private m_ciClassInfosForMatching As ClassInfoCollection
    ''' <summary>
    ''' Upper-cased class whose unmatched database instances are reported as deleted; an empty
    ''' string turns off all sibling loading and every "del" element.
    ''' </summary>
    Private m_sToBeDeletedRootClass As String

#End Region 'Private fields

#Region " Public fields"
    ' we'll keep it for the moment for testing and/or debugging
    Private m_hobject As HObject
    Private m_numberOfMatchedObjects As Long
#End Region 'Public fields

#Region "Public properties"
    ''' <summary>
    ''' Plain stored value; it is read and written only through this property.
    ''' </summary>
    Public Property NumberOfMatchedObjects As Long
        Get
            Return m_numberOfMatchedObjects
        End Get
        Set(value As Long)
            m_numberOfMatchedObjects = value
        End Set
    End Property

    ''' <summary>
    ''' Carries the object chosen by an AskMatchObj handler; CallForEventForMatchedObjects sets it
    ''' to Nothing before raising the event and throws if it is still Nothing afterwards.
    ''' </summary>
    <CLSCompliant(False)>
    Public Property Hobject As HObject
        Get
            Return m_hobject
        End Get
        Set(value As HObject)
            m_hobject = value
        End Set
    End Property
    ''' <summary>
    ''' Set by GetMatchFields in InitConfig; assigning it later does not rebuild m_htMatchFields.
    ''' </summary>
    Public Property UseIdBlock() As Boolean
        Get
            Return m_fUseIDBlock
        End Get
        Set(ByVal Value As Boolean)
            m_fUseIDBlock = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the output HDocDatabase element of the latest ProcessRaw run, the same element
    ''' exposed by HdocSubtree.
    ''' </summary>
    Public ReadOnly Property ExportedXml() As XmlElement
        Get
            Return m_xeHDocXML
        End Get
    End Property

    Public ReadOnly Property DBConvertedInfo() As DBConvertedInfo
        Get
            Return m_DBConvInfo
        End Get
    End Property

    ''' <summary>
    ''' Returns the live table, so callers that change it change what MatchObj uses.
    ''' </summary>
    Public ReadOnly Property MatchFields() As Hashtable
        Get
            Return m_htMatchFields
        End Get
    End Property

#End Region 'Public properties

#Region "friends"
    ' added for enable connection with OLAP node
    Public Sub SetMatchFields(ByVal matchFields As Hashtable)
        ' Replaces the whole table; MatchObj expects class-name keys, looked up case-sensitively,
        ' mapping to ArrayLists of attribute names present in input ObjectAttr elements.
        m_htMatchFields = matchFields
    End Sub

#End Region 'friends

    ''' <summary>
    ''' Order matters: the connection must exist before CheckDBConvWithDB reads its configuration,
    ''' and m_DBConvInfo must be built before GetMatchFields reads DBConvertedInfo in ID-block mode.
    ''' </summary>
    Public Overrides Sub InitConfig(ByVal xmlConfig As XmlElement)
        MyBase.InitConfig(xmlConfig)
        ' Both class-info collections are prepared here because the matching code indexes them by
        ' class name.
        InputClassInfos.FixClassInfo()
        OutputClassInfos.FixClassInfo()
        m_xslName = xmlConfig.GetAttribute("XSL")
        ' The stylesheet is loaded once here and reused by every XmlCompare call.
        m_xt = Misc.SafeLoadXsl(m_xslName)

        Dim credentials As LanmelixCredentials
        Dim sMsg As String = ""
        ' With ErrorMessage, GetSecFromConfig throws when HDocDB is missing, so xeDB is never
        ' Nothing below.
        Dim xeDB As XmlElement = GetSecFromConfig(xmlConfig, "HDocDB", ILogWriter.MessageType.ErrorMessage)

        ' GetAttribute returns an empty string for a missing attribute, so the length test covers
        ' both absent and empty values.
        m_sIniFileName = xeDB.GetAttribute("IniFile")
        If m_sIniFileName.Length = 0 Then
            sMsg = "Incomplete DB information in config file - ini file name is empty."
            ThrowException(sMsg)
        End If

        ' Credentials are resolved from the ini file together with the HDocDB section.
        credentials = GetPasswordForHdoc(m_sIniFileName, xeDB)
        m_sUser = credentials.UserName
        m_sPass = credentials.Password
        If m_sUser.Length = 0 Then
            sMsg = "Incomplete DB information in INI file - user name is empty."
            ThrowException(sMsg)
        End If

        ' A missing DocTimeStampField is rejected here because every comparer built later needs
        ' it.
        m_sDocDateField = xeDB.GetAttribute("DocTimeStampField")
        If m_sDocDateField.Length = 0 Then
            sMsg = "Incomplete DB information in config file - name of a document attribute containing time stamp ('DocTimeStampField') is not specified."
            ThrowException(sMsg)
        End If

        ' xeDB is reused to hold the CrossDomainInfo XML, located by its Name attribute in the
        ' configuration.
        xeDB = Misc.GetXmlFromFileInConfig(xmlConfig, "CrossDomainInfo", "Name")
        m_DBConvInfo = New DBConvertedInfo(xeDB)

        ' The connection opens before the consistency check because CheckDBConvWithDB reads
        ' m_HDocObj.ConfigurationXml.
        InitDB()

        ' sMsg is passed ByRef, and the failing check fills it with the text that is thrown.
        If Not CheckDBConvWithDB(sMsg) Then
            ThrowException(sMsg)
        End If

        ' SelectSingleNode yields Nothing when the section is absent, and GetMatchFields then
        ' leaves m_htMatchFields as Nothing.
        GetMatchFields(CType(xmlConfig.SelectSingleNode("ExtraMatchFields"), XmlElement))
        ' Updates stay on only when the returned value is exactly "1"; any other value turns them
        ' off.
        m_fUpdateObjects = Misc.GetAttributeInConfig(xmlConfig, "Channel", "UpdateObjects") = "1"
        ' An absent FindDeletedObjects section, or one with Apply other than "1", yields an empty
        ' class and turns deletion tracking off.
        m_sToBeDeletedRootClass = GetToBeDeletedRootClass(CType(xmlConfig.SelectSingleNode("FindDeletedObjects"), XmlElement))
        ' Actions later provides the chosen action for each conflict event raised during matching.
        Actions.Init(CType(xmlConfig.SelectSingleNode("Actions"), XmlElement))
    End Sub

#Region "Private methods"
    Private Shared Function GetToBeDeletedRootClass(xe As XmlElement) As String
        ' Returns an empty string unless the element exists and Apply is "1"; the class name is
        ' upper-cased, for example ToBeDeletedRootClass="Part" becomes "PART".
        If xe Is Nothing Then
            Return String.Empty
        End If
        If xe.GetAttribute("Apply") = "1" Then
            Return UCase(xe.GetAttribute("ToBeDeletedRootClass"))
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Builds m_htMatchFields in one of two modes: from ID-block fields of a separate class-info
    ''' file mapped to output names, or from explicit Object/ObjectAttr lists.
    ''' </summary>
    Private Sub GetMatchFields(ByVal xeMatchFields As Xml.XmlElement)
        Dim lstClassMatchFields As ArrayList
        Dim ciClassInfo As ClassInfo
        Dim diInfo As DictionaryEntry
        Dim dbciClassInfo As DBConvertedClassInfo
        Dim fIsAtLeastOneMatchField As Boolean

        If Not xeMatchFields Is Nothing Then
            ' Only Apply="0" disables the section; a missing Apply attribute still builds the
            ' table.
            If xeMatchFields.GetAttribute("Apply") = "0" Then
                Exit Sub
            End If
            m_htMatchFields = New Hashtable

            'ID block from ClassInfo for matching should be used instead
            If xeMatchFields.GetAttribute("UseIDBlock") = "1" And xeMatchFields.HasAttribute("ClassInfo") Then
                m_fUseIDBlock = True

                ' The class information is loaded through Misc.SafeLoadXml from the value of the
                ' ClassInfo attribute.
                m_ciClassInfosForMatching = New ClassInfoCollection(Misc.SafeLoadXml(xeMatchFields.GetAttribute("ClassInfo")).DocumentElement)

                For Each dbciClassInfo In DBConvertedInfo.DBClassInfo
                    ' Classes without an input or output name, and the ROOT input class, get no
                    ' match fields.
                    If dbciClassInfo.InputClassName <> "" And dbciClassInfo.OutputClassName <> "" And UCase(dbciClassInfo.InputClassName) <> "ROOT" Then
                        ' The class must exist in the separately loaded collection under its input
                        ' name.
                        ciClassInfo = m_ciClassInfosForMatching(dbciClassInfo.InputClassName)

                        lstClassMatchFields = New ArrayList
                        fIsAtLeastOneMatchField = False

                        ' Only ID-block fields that are also input attributes of the class are
                        ' kept, translated to output names; with ID block {CODE, NAME} and only
                        ' CODE among the input attributes, the list holds just CODE's output name.
                        For Each diInfo In ciClassInfo.IDBlockFields
                            If ContainsAttribute(dbciClassInfo.InputAttributesNames, CStr(diInfo.Key)) Then
                                lstClassMatchFields.Add(dbciClassInfo.GetDBConvertedAttributeByInputName(CStr(diInfo.Key)).OutputName)
                                fIsAtLeastOneMatchField = True
                            End If
                        Next
                        ' A class with no mapped ID-block field gets no entry, so MatchObj skips
                        ' field matching for it.
                        If fIsAtLeastOneMatchField Then
                            ' In this mode the key is the output class name as stored, not
                            ' upper-cased.
                            m_htMatchFields.Add(dbciClassInfo.OutputClassName, lstClassMatchFields)
                        End If
                    End If
                Next
            Else
                'Old code
                m_fUseIDBlock = False
                ' In this mode both class and attribute names are upper-cased; a repeated Class
                ' value makes Hashtable.Add throw.
                For Each xnClass As XmlNode In xeMatchFields.SelectNodes("Object")
                    lstClassMatchFields = New ArrayList
                    For Each xnClassAttr As XmlNode In xnClass.SelectNodes("ObjectAttr")
                        lstClassMatchFields.Add(UCase(xnClassAttr.Attributes("Name").Value))
                    Next
                    m_htMatchFields.Add(UCase(xnClass.Attributes("Class").Value), lstClassMatchFields)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear scan with VB string equality; an empty collection yields False.
    ''' </summary>
    Private Shared Function ContainsAttribute(attributesNamesCollection As ICollection, attributeName As String) As Boolean
        For Each attributeNameForLoop As String In attributesNamesCollection
            If attributeNameForLoop = attributeName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Check with input XML (using DBConvInfo) and with DB according of DB config.
    '''    1) Chech all input classes
    '''    2) Check all input attributes
    ''' </summary>
    Private Function CheckDBConvWithDB(ByRef sMsg As String) As Boolean
        ' Gathers, from the connection's configuration, each object type's primary key and form
        ' fields, and the form fields of DOCUMENT and its subtypes, then lets m_DBConvInfo check
        ' itself against them.
        Dim htObjToPK As New Hashtable  'dictionary with pairs ObjectType - PrimaryKey
        Dim htClassToFields As New Hashtable    'dictionary with pairs ObjectType - ArrayOfFields
        ' htFormFields refers to the same table as htClassToFields, and htFormFieldsDoc to the
        ' same table as htDocObjToFields.
        Dim htFormFields As Hashtable = htClassToFields
        Dim htDocObjToFields As New Hashtable   'dictionary with pairs DocumentType - ArrayOfFields
        Dim htFormFieldsDoc As Hashtable = htDocObjToFields
        Dim al As ArrayList
        Dim sClass As String

        sMsg = ""

        Dim xeHDocCfg As XmlElement = m_HDocObj.ConfigurationXml()
        For Each xnClsCfg As XmlNode In xeHDocCfg.SelectNodes("//HDocCfg/ObjectTypes/ObjectType")
            sClass = xnClsCfg.Attributes("TableName").Value
            ' Every configured ObjectType needs a PrimaryKey/Field/@Name, and a repeated TableName
            ' makes Add throw.
            htObjToPK.Add(sClass, xnClsCfg.SelectSingleNode("./PrimaryKey/Field/@Name").InnerText)

            'Get all fields for each class specified in HDocCfg
            al = New ArrayList
            ' All FormField names of a type are collected in document order.
            For Each xnFld As XmlNode In xnClsCfg.SelectNodes("FormFields/FormField")
                al.Add(xnFld.Attributes("Name").Value)
            Next
            htClassToFields.Add(sClass, al)
        Next
        'the fields from DOCUMENT class...
        htFormFieldsDoc.Add("DOCUMENT", htFormFields.Item("DOCUMENT"))
        'plus all fields from subclasses of DOCUMENT class
        For Each xnClsCfg As XmlNode In xeHDocCfg.SelectNodes("//HDocCfg/ObjectTypes/ObjectType[@TableName='DOCUMENT']/ObjectType")
            ' Subtypes of DOCUMENT are keyed by TypeName and placed in the same table as the
            ' DOCUMENT entry added above.
            sClass = xnClsCfg.Attributes("TypeName").Value
            'Get all fields for each type specified in HDocCfg
            al = New ArrayList
            For Each xnFld As XmlNode In xnClsCfg.SelectNodes("FormFields/FormField")
                al.Add(xnFld.Attributes("Name").Value)
            Next
            ' A subtype whose TypeName is DOCUMENT or repeats another one makes Add throw.
            htFormFieldsDoc.Add(sClass, al)
        Next

        ' OrElse stops at the first failing check, so sMsg holds that check's message and later
        ' checks do not run.
        If Not m_DBConvInfo.CheckDBConvertedWithDBForObjects(sMsg, htObjToPK) _
        OrElse Not m_DBConvInfo.CheckDBConvertedClassInfoForKeyFields(sMsg, htObjToPK) _
        OrElse Not m_DBConvInfo.CheckDBForFormFields(sMsg, htFormFields, XmlIdName) _
        OrElse Not m_DBConvInfo.CheckDBForDocumentFormFields(sMsg, htFormFieldsDoc) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function GetSecFromConfig(xeConfig As XmlElement, sSecName As String, ErrType As ILogWriter.MessageType) As XmlElement
        Dim xeTmp As XmlElement
        Dim sMsg As String

        ' Looks the section up as a direct child of the configuration element.
        xeTmp = xeConfig.SelectSingleNode(sSecName)
        If Not xeTmp Is Nothing Then
            Return xeTmp
        End If

        sMsg = String.Format(CultureInfo.CurrentCulture, "There is no section '{0}' in config file.", sSecName)
        ' Only ErrorMessage throws; any other type logs and returns Nothing, which the caller must
        ' handle.
        If ErrType = ILogWriter.MessageType.ErrorMessage Then
            Throw New ArgumentException(sMsg)
        End If

        Write2Log(ErrType, MessageId.NoConfigSection, sMsg)
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the existing connection when both the ini file and the user are unchanged; a changed
    ''' password alone does not reconnect.
    ''' </summary>
    Private Sub InitDB()
        'check whether initialized
        If Not (m_HDocObj Is Nothing) AndAlso m_HDocObj.IniFileName = m_sIniFileName AndAlso _
            m_HDocObj.UserName = m_sUser Then
            ' Hdoc already initialized to m_sIniFileName and m_sUser
            Exit Sub
        End If

        ' Otherwise a new Hdoc is created and initialized with the stored ini file name, user and
        ' password.
        m_HDocObj = New Hdoc(Me)
        m_HDocObj.InitHDComponents(m_sIniFileName, m_sUser, m_sPass)
    End Sub

    ''' <summary>
    ''' Setting the field to Nothing makes repeated calls do nothing and lets InitDB create a new
    ''' connection later.
    ''' </summary>
    Private Sub UnInitDB()
        If Not (m_HDocObj Is Nothing) Then
            m_HDocObj.UninitializeHDComponents()
            m_HDocObj = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The message id is logged by its enum name under this node's name.
    ''' </summary>
    Public Sub Write2Log(messageType As ILogWriter.MessageType, messageId As MessageId, message As String)
        Logger.Write(NodeName, messageType, messageId.ToString, message)
    End Sub

    ''' <summary>
    ''' Matches the input hierarchy against the database and returns the updated LANMELIXNodeInput
    ''' element. The database side of the matched objects is collected in a separate document,
    ''' exposed through ExportedXml.
    ''' </summary>
    Protected Overrides Function ProcessRaw(ByVal xmlInput As System.Xml.XmlElement) As System.Xml.XmlElement
        ' Steps: reset the TOBISActions holder, validate the input, build the output skeleton,
        ' check the deletion-tracking class, load top siblings, match every root-class object
        ' recursively, add unmatched top objects as deleted, then handle the log document and copy
        ' ROOT display attributes.
        Dim xdOutput As New XmlDocument
        Dim CmpObj As XmlComparer
        Dim htTopSiblings As Hashtable = Nothing
        Dim rHDocImp, xeHL As XmlElement

        ' All status marks go into the document owning the element returned by Misc.CopyXml; that
        ' document's LANMELIXNodeInput root is returned at the end.
        Dim xeToBeUpdated As XmlDocument = Misc.CopyXml(xmlInput).OwnerDocument

        'reset global variable
        m_xeFixInTOBIS = Nothing

        'create Action element if it does not exist
        InitTOBISActions(xeToBeUpdated)

        'get Hdoc part from input XML       
        ' convert to 'HobjectXml' object
        m_hoInputXML = New HobjectXml(xeToBeUpdated.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase"))

        If m_hoInputXML Is Nothing Then
            ThrowException("Invalid input XML format.")
        End If

        ' Validation runs before any node is read from the HDocDatabase element.
        ValidateInputXml(m_hoInputXML.Element)

        ' The first Hierarchy's name is used for the output skeleton, every database lookup and
        ' the ROOT display lookup below.
        Dim sHName As String = m_hoInputXML.Element.SelectSingleNode("Hierarchies/Hierarchy/@Name").InnerText

        ' The output document starts with one empty Hierarchy of the same name; matched database
        ' objects are appended under it.
        xdOutput.LoadXml("<HDocDatabase version=""1.0""><Hierarchies><Hierarchy Name=""" & sHName & """ /></Hierarchies></HDocDatabase>")
        m_xeHDocXML = xdOutput.DocumentElement

        'read topSibling from HyperDoc and mark them at matched
        rHDocImp = xdOutput.SelectSingleNode("//Hierarchy")

        'prepare configurated comparer instance
        CmpObj = New XmlComparer(XmlIdName, m_sDocDateField, m_DBConvInfo)

        'match Root classes
        Dim sRootTobis As String = m_DBConvInfo.GetTobisRootClass(Nothing, OutputClassInfos)

        ' IsAncestor starts from the parent of the TOBIS root class, so a tracked class equal to
        ' the root passes; with root PART and tracked class ASSY above PART, the check is True and
        ' configuration is rejected.
        If m_sToBeDeletedRootClass <> "" Then
            ' ToBeDeletedRootClass must be the same as or be a descendant of the TOBIS root class
            If IsAncestor(m_sToBeDeletedRootClass, sRootTobis) Then
                ' Ancestor class ...
                ThrowException(String.Format(CultureInfo.CurrentCulture, _
                                             "Parameter 'ToBeDeletedRootClass' (value '{0}') must be equal or below TOBIS root class (value '{1}').", m_sToBeDeletedRootClass, sRootTobis))
            End If
        End If

        ' For export of registered list objects:
        InitTopSiblingsIfNeeded(htTopSiblings, sHName, sRootTobis)

        'go thru all hobject elements with given class and match
        For Each xeHL In m_hoInputXML.Element.SelectNodes("Hierarchies/Hierarchy//HObject[@Class='" & sRootTobis & "']")
            ' Every root-class object anywhere in the hierarchy is matched with fIgnoreParent True
            ' and no database parent; the output Hierarchy serves as its database parent element.
            MatchObj(CmpObj, xeHL, sHName, Nothing, htTopSiblings, True, rHDocImp)
        Next
        ' Entries still in htTopSiblings after all root objects were matched have no input
        ' counterpart and are added as deleted.
        AddTopNotMatchedChildrenAsDeleted(m_hoInputXML.Element, htTopSiblings)

        'read LogDoc from HyperDoc and mark them at matched
        ' we must verify that mdoc is present under the HL (not links under the objects)
        Dim xeLog As XmlElement = m_hoInputXML.Element.SelectSingleNode("//LogDocs/LogDoc")
        ' Only the first LogDoc is processed.
        If Not xeLog Is Nothing Then
            Dim sID As String
            Dim lDocType As Long

            sID = xeLog.GetAttribute("ID")
            Dim sDocType As String = xeLog.GetAttribute("DocType")
            ' A non-numeric or empty DocType is passed to ExportDoc as 0.
            If IsNumeric(sDocType) Then
                lDocType = CLng(sDocType)
            Else
                lDocType = 0
            End If
            ' When the document exists, it is imported under the output HDocDatabase and narrowed
            ' to its LogDoc child; when it doesn't, MatchDoc receives Nothing and marks the input
            ' as "add".
            Dim rDocTmp As XmlElement = m_HDocObj.ExportDoc(sID, lDocType)
            If Not rDocTmp Is Nothing Then
                rDocTmp = CType(xdOutput.SelectSingleNode("//HDocDatabase").AppendChild( _
                                xdOutput.ImportNode(rDocTmp, True)), XmlElement)
                rDocTmp = CType(rDocTmp.SelectSingleNode("LogDoc"), XmlElement)
            End If
            MatchDoc(CmpObj, xeLog, rDocTmp)
        End If

        ' The sibling table is cleared once deletions have been written.
        If Not htTopSiblings Is Nothing Then
            htTopSiblings.Clear()
            htTopSiblings = Nothing
        End If

        'change status on processing instruction
        xeHL = xeToBeUpdated.SelectSingleNode("//Hierarchy")
        ' ROOT display attributes come from the hierarchy configuration, found by the upper-cased
        ' hierarchy name; the configuration must contain that ROOT class with all three
        ' attributes.
        Dim rClTmp As XmlElement = m_HDocObj.HierarchiesXml.SelectSingleNode("//Hierarchy[@TableName='" & _
                                                                              UCase(xeHL.GetAttribute("Name")) & _
                                                                              "']/ObjectClass[@Name='ROOT']")
        Dim sDN As String = rClTmp.Attributes.GetNamedItem("DisplayName").Value
        Dim sLT As String = rClTmp.Attributes.GetNamedItem("LabelText").Value
        Dim sRL As String = rClTmp.Attributes.GetNamedItem("RootLabel").Value

        ' The input hierarchy must have a direct HObject with Class exactly "Root"; the XPath test
        ' is case-sensitive.
        Dim rRoot As XmlElement = CType(xeHL.SelectSingleNode("HObject[@Class='Root']"), XmlElement)
        rRoot.SetAttribute("DisplayName", sDN)
        rRoot.SetAttribute("LabelText", sLT)
        rRoot.SetAttribute("RootLabel", sRL)

        ' The whole updated input is returned; database objects are available separately through
        ' ExportedXml.
        Return CType(xeToBeUpdated.SelectSingleNode("/LANMELIXNodeInput"), XmlElement)
    End Function

    ''' <summary>
    ''' Appends one "del" element per database child left in the table; ids follow the parent's id,
    ''' for example parent id X7 with two leftovers gives X7_del_0 and X7_del_1 in Hashtable
    ''' enumeration order.
    ''' </summary>
    Private Sub AddNotMatchedChildrenAsDeleted(xeParent As XmlElement, htHDocSiblings As Hashtable)
        Dim count As Integer = 0
        If m_sToBeDeletedRootClass <> "" Then
            If Not IsNothing(htHDocSiblings) Then
                For Each hoHDocChild As HObject In htHDocSiblings.Values
                    xeParent.AppendChild(CreateElemFromHO(xeParent.OwnerDocument, hoHDocChild, GetXmlIdValue(xeParent) & "_del_" & CStr(count), True))
                    count += 1
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each leftover top sibling a "del" element is built, then the database parent chain is
    ''' walked upward: the first ancestor found in the input receives the chain, and ancestors not
    ''' found are wrapped around it as "unc" elements.
    ''' </summary>
    Private Sub AddTopNotMatchedChildrenAsDeleted(xeInput As XmlElement, htHDocSiblings As Hashtable)
        Dim count As Integer = 0
        Dim xeTemp As XmlElement
        Dim xmldoc As XmlDocument = xeInput.OwnerDocument
        If m_sToBeDeletedRootClass <> "" Then
            If Not IsNothing(htHDocSiblings) Then
                ' The id prefix is the id of the first HObject in the input carrying the XML id
                ' attribute.
                Dim sIdPrefix As String = GetXmlIdValue(CType(xeInput.SelectSingleNode(".//HObject[ObjectAttr[@Name='" & XmlIdName & "']]"), XmlElement))
                For Each hoHDocChild As HObject In htHDocSiblings.Values
                    Dim hoTopSib As HObject = hoHDocChild
                    Dim xeParent As XmlElement = Nothing
                    ' count is shared by all leftovers and also grows with every wrapper or
                    ' placement; with prefix A1, a PART leftover gives A1_PART_del_0, a missing
                    ' parent ASSY gives A1_ASSY_unc_0, the next placement brings count to 2, and
                    ' the next leftover starts at _del_2.
                    Dim xeUnc As XmlElement = CreateElemFromHO(xmldoc, hoHDocChild, sIdPrefix & "_" & Misc.CanonicalForm(hoHDocChild.GetClass.GetName) & "_del_" & CStr(count), True)
                    Do
                        hoTopSib = hoTopSib.GetParent
                        ' The search covers the whole input document, so an ancestor matched
                        ' anywhere in it receives the chain.
                        xeParent = CType(xmldoc.SelectSingleNode("//" & GetXPathForHO(hoTopSib)), XmlElement)
                        If Not xeParent Is Nothing Then
                            count += 1
                            xeParent.AppendChild(xeUnc)
                        Else
                            ' The wrapper carries only ID-block, description and id attributes,
                            ' with Status "unc".
                            xeTemp = CreateElemFromHO(xmldoc, hoTopSib, sIdPrefix & "_" & Misc.CanonicalForm(hoTopSib.GetClass.GetName) & "_unc_" & CStr(count), False)
                            count += 1
                            xeTemp.AppendChild(xeUnc)
                            xeUnc = xeTemp
                        End If
                    Loop Until hoTopSib.IsRoot Or Not xeParent Is Nothing

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an XPath step that finds the input element for a database object: ROOT by class
    ''' alone, other classes by class plus one ObjectAttr test per ID-block field holding the
    ''' object's current database value.
    ''' </summary>
    Private Function GetXPathForHO(ho As HObject) As String
        Dim sHOClass As String
        Dim ciCurr As ClassInfo
        Dim s As String

        If ho.IsRoot Then
            ' translate maps lowercase r, o and t to uppercase, so Class values such as Root or
            ' root all compare equal to ROOT.
            s = "HObject[translate(@Class,'rot','ROT')='ROOT']"
        Else
            sHOClass = Misc.CanonicalForm(ho.GetClass.GetName)
            ciCurr = InputClassInfos(sHOClass)
            s = String.Format(CultureInfo.CurrentCulture, "HObject[@Class='{0}'", sHOClass)
            For Each sAttrNameInKey As String In ciCurr.IdBlockFields.Keys
                ' For class PART with ID-block field CODE whose value is 42, the step becomes
                ' HObject[@Class='PART' and ObjectAttr[@Name='CODE' and @Value=…]] with the quoted
                ' form of 42 from Misc.Quote4XmlSelect.
                s = s & " and " & String.Format(CultureInfo.CurrentCulture, "ObjectAttr[@Name='{0}' and @Value={1}]", sAttrNameInKey, Misc.Quote4XmlSelect(CStr(ho.GetDBObject.GetAttrVal(sAttrNameInKey).GetCurrValue)))
            Next
            s = s & "]"
        End If
        Return s
    End Function

    ''' <summary>
    ''' The attribute name is upper-cased and the value is the current database value converted with
    ''' CStr.
    ''' </summary>
    Private Shared Function CopyOneAttributeFromHobject(hobjectToCopy As HObject, attributeName As String, xmlDocument As XmlDocument) As XmlElement
        Dim xeAttr As XmlElement = xmlDocument.CreateElement("ObjectAttr")
        xeAttr.SetAttribute("Name", UCase(attributeName))
        xeAttr.SetAttribute("Value", CStr(hobjectToCopy.GetDBObject.GetAttrVal(attributeName).GetCurrValue))
        Return xeAttr
    End Function

    ''' <summary>
    ''' Builds a minimal HObject from a database object: Class, Status "del" or "unc", the ID-block
    ''' fields, the description field, and the XML id attribute set to sNewXMLID.
    ''' </summary>
    Private Function CreateElemFromHO(xd As XmlDocument, ho As HObject, sNewXMLID As String, fDel As Boolean) As XmlElement
        Dim sHOClass As String
        Dim ciCurr As ClassInfo
        Dim sAttrName As String

        Dim xeHOfromHdoc As XmlElement = xd.CreateElement("HObject")
        sHOClass = Misc.CanonicalForm(ho.GetClass.GetName)
        xeHOfromHdoc.SetAttribute("Class", sHOClass)
        ' fDel True gives "del", otherwise "unc".
        xeHOfromHdoc.SetAttribute("Status", CStr(IIf(fDel, "del", "unc")))
        ciCurr = InputClassInfos.Item(sHOClass)
        For Each sAttrNameInKey As String In ciCurr.IdBlockFields.Keys
            xeHOfromHdoc.AppendChild(CopyOneAttributeFromHobject(ho, sAttrNameInKey, xeHOfromHdoc.OwnerDocument))
        Next
        ' The description field is skipped when it is already an ID-block field, so no attribute
        ' appears twice.
        If Not ciCurr.IdBlockFields.Contains(ciCurr.DescriptionFieldName) Then
            xeHOfromHdoc.AppendChild(CopyOneAttributeFromHobject(ho, ciCurr.DescriptionFieldName, xeHOfromHdoc.OwnerDocument))
        End If
        ' The XML id attribute is added last, named by XmlIdName and not upper-cased.
        Dim xeAttr As XmlElement = xd.CreateElement("ObjectAttr")
        sAttrName = XmlIdName
        xeAttr.SetAttribute("Name", sAttrName)
        xeAttr.SetAttribute("Value", sNewXMLID)
        xeHOfromHdoc.AppendChild(xeAttr)

        Return xeHOfromHdoc

    End Function

    ''' <summary>
    ''' Chooses the LogDoc status: missing in the database gives "add"; present with updates enabled
    ''' gives "upd" without comparing; otherwise CompareDoc decides between "unc" and "upd".
    ''' </summary>
    Private Sub MatchDoc(ByVal CmpObj As XmlComparer, ByVal xeInpLogDoc As XmlElement, ByVal xeHDocLogDoc As XmlElement)
        Dim sActionLD As String
        Dim sPatternSearch As String
        Dim sID As String
        Dim xdTmp As XmlDocument
        Dim xeTmp As XmlElement

        If xeHDocLogDoc Is Nothing Then
            sActionLD = "add"
        Else
            If IsObjectUpdateEnabled() Then
                sActionLD = "upd"
            Else
                If CmpObj.CompareDoc(xeHDocLogDoc.CreateNavigator.Select("."), xeInpLogDoc.CreateNavigator.Select(".")) Then
                    sActionLD = "unc"
                Else
                    sActionLD = "upd"
                End If
            End If
        End If
        ' Changed or new documents only get a Status; unchanged ones are removed from the input
        ' together with every link to them.
        If sActionLD <> "unc" Then
            xeInpLogDoc.SetAttribute("Status", sActionLD)
        Else
            'remove it
            sID = xeInpLogDoc.GetAttribute("ID")
            xdTmp = xeInpLogDoc.OwnerDocument
            ' The union selects object links to this LogDoc by ID and spot links by LogDocID,
            ' anywhere in the document.
            sPatternSearch = "//ObjDocLinks/Link[LogDoc/@ID='" & sID & "'] | //SpotObjLinks/Link[Spot/@LogDocID='" & sID & "']"
            For Each xeTmp In xdTmp.SelectNodes(sPatternSearch)
                xeTmp.ParentNode.RemoveChild(xeTmp)
            Next
            ' The links go first, then the LogDoc element itself.
            xeInpLogDoc.ParentNode.RemoveChild(xeInpLogDoc)
        End If
    End Sub

    ''' <summary>
    ''' Matches one input object against a given database element, or marks it "add" when none is
    ''' given, then matches its children and reports unmatched database children as deleted.
    ''' </summary>
    Public Sub DoMatching(xmlCurrentHobject As XmlElement, xmlHdocHobject As XmlElement)
        Dim hoHdocParent As HObject = Nothing
        Dim CmpObj As New XmlComparer(XmlIdName, m_sDocDateField, m_DBConvInfo)
        Dim htHDocSiblings As Hashtable = Nothing

        'reset global variable
        m_xeFixInTOBIS = Nothing

        'create Action element if it does not exist
        InitTOBISActions(xmlCurrentHobject.OwnerDocument)

        'get Hdoc part from input XML
        Dim sHierName As String = m_hoInputXML.Element.SelectSingleNode("Hierarchies/Hierarchy/@Name").InnerText

        ' The input class selects the top sibling loading when no database parent exists.
        Dim sClass As String = xmlCurrentHobject.GetAttribute("Class")
        Dim sAction As String
        Dim xeHDocParent As XmlElement = CType(m_xeHDocXML.SelectSingleNode("//Hierarchy"), XmlElement)

        ' With a database element, the input is compared, its database object is fetched by the
        ' input's key attributes, the database branch is attached to the output tree, and TOBIS
        ' actions are adjusted.
        If Not xmlHdocHobject Is Nothing Then

            'compare XML element
            CompareObjects(CmpObj, xmlCurrentHobject, xmlHdocHobject)

            'get coresponding HObject
            hoHdocParent = GetHObjectFromXML(xmlHdocHobject, sHierName)

            'append HDoc part into Tree and fix its parent
            Append2HDocTreeXMLAndFixParents(CmpObj, xeHDocParent, xmlHdocHobject, hoHdocParent, xmlCurrentHobject)

            'fix Tobis Actions
            FixTobisActions(xmlCurrentHobject, xmlHdocHobject)
        Else
            ' Without a database element, the object is new and its children are matched with no
            ' database parent.
            sAction = "add"
            xmlCurrentHobject.SetAttribute("Status", sAction)
        End If

        ' is there a parent hobject?
        If Not IsNothing(hoHdocParent) Then
            'read topSibling from HyperDoc and mark them at matched
            InitSiblingsIfNeeded(htHDocSiblings, hoHdocParent, Nothing, True)
        Else
            ' Top siblings load only when this class equals the tracked deletion class.
            InitTopSiblingsIfNeeded(htHDocSiblings, sHierName, sClass)
        End If

        'add rest children recursively
        For Each xeChild As XmlElement In xmlCurrentHobject.SelectNodes("HObject")
            ' hoHdocParent is the database object for xmlCurrentHobject itself, so children are
            ' searched below it.
            MatchObj(CmpObj, xeChild, sHierName, hoHdocParent, htHDocSiblings, False, xeHDocParent)
        Next

        'add all unmatched HObject as deleted
        If Not IsNothing(hoHdocParent) Then
            ' With a database object, leftovers are added as "del" children of this element;
            ' without one, they are placed through their database ancestors.
            AddNotMatchedChildrenAsDeleted(xmlCurrentHobject, htHDocSiblings)
        Else
            AddTopNotMatchedChildrenAsDeleted(xmlCurrentHobject, htHDocSiblings)
        End If

        'remove reference
        If Not htHDocSiblings Is Nothing Then
            htHDocSiblings.Clear()
            htHDocSiblings = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads all database children of hoHDocParent, across every child class, into a table keyed by
    ''' Misc.MarshallKey, but only when tracking is on and the caller supplied no parent-level
    ''' table.
    ''' </summary>
    Private Sub InitSiblingsIfNeeded(ByRef htHDocSiblings As Hashtable _
                                     , hoHDocParent As HObject _
                                     , htHDocParentSiblings As Hashtable _
                                     , Optional fInit As Boolean = False _
                                     )
        Dim sCurrClass As String = Misc.CanonicalForm(hoHDocParent.GetClass.GetName)
        'test second parameter
        If m_sToBeDeletedRootClass <> "" Then
            If IsNothing(htHDocParentSiblings) Then
                ' Loading happens when this class is the direct parent of the tracked class, or,
                ' when fInit is set, when CheckClassRelationhip accepts it; otherwise the ByRef
                ' table stays as the caller passed it.
                If AreChildrenToBeDeleted(sCurrClass) OrElse (fInit AndAlso CheckClassRelationhip(m_sToBeDeletedRootClass, sCurrClass)) Then
                    htHDocSiblings = New Hashtable
                    For Each sChildClass As String In GetChildrenClasses(sCurrClass)
                        ' Each child class's foreign key to the parent is compared with item 1 of
                        ' the parent's key row.
                        Dim sFKF As String = m_HDocObj.GetForeignKeyFieldName(hoHDocParent.GetTree.GetTreeDef.GetName, sChildClass)
                        Dim alAllChildren As ArrayList = m_HDocObj.FindObjectInHdoc(hoHDocParent.GetTree.GetTreeDef.GetName, sChildClass, _
                                                New HdocCondition() {New HdocCondition(sFKF, ConditionType.EqualOp, _
                                                 CStr(hoHDocParent.GetDBObject.GetKeyVal().GetRow().Item(1)))})

                        For Each hoHDocChild As HObject In alAllChildren
                            ' Keys come from Misc.MarshallKey, and a repeated key makes Add throw.
                            htHDocSiblings.Add(Misc.MarshallKey(hoHDocChild), hoHDocChild)
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when the given class is the direct parent of the tracked class in the conversion tree.
    ''' The comparison is case-sensitive. A tracked top class has no parent class.
    ''' </summary>
    Private Function AreChildrenToBeDeleted(sParentClass As String) As Boolean
        ' check whether parent is of class of 'parent' of the class for which
        ' we need to 'delete' all other instances
        Dim dbciParent As DBConvertedClassInfo = m_DBConvInfo.GetParent(m_DBConvInfo.GetDBConvertedClassByOutputName(m_sToBeDeletedRootClass))
        ' Reached only through InitSiblingsIfNeeded, which checks first that a tracked class is
        ' configured.
        Return dbciParent IsNot Nothing AndAlso dbciParent.OutputClassName = sParentClass
    End Function

    ''' <summary>
    ''' True when sParentClass equals the tracked class's parent, ignoring case, or lies below it;
    ''' with chain PRODUCT &gt; ASSY &gt; PART and PART tracked, ASSY and PART give True while
    ''' PRODUCT gives False.
    ''' </summary>
    Private Function CheckClassRelationhip(sToBeDeletedRootClass As String, sParentClass As String) As Boolean
        Dim dbciParentToRoot As DBConvertedClassInfo
        dbciParentToRoot = m_DBConvInfo.GetParent(m_DBConvInfo.GetDBConvertedClassByOutputName(sToBeDeletedRootClass))
        Dim sParentClassToBeDeleted As String = dbciParentToRoot.OutputClassName
        If String.Compare(sParentClassToBeDeleted, sParentClass, True, CultureInfo.CurrentCulture) = 0 _
                        OrElse
                        IsAncestor(sParentClassToBeDeleted, sParentClass) Then
            ' Ancestor class ...
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads every database instance of sClass in the hierarchy when sClass equals the tracked
    ''' class, ignoring case.
    ''' </summary>
    Private Sub InitTopSiblingsIfNeeded(ByRef htHDocSiblings As Hashtable _
                                    , sHierName As String _
                                    , sClass As String _
                                    )
        If m_sToBeDeletedRootClass <> "" Then
            If String.Compare(m_sToBeDeletedRootClass, sClass, True, CultureInfo.CurrentCulture) = 0 Then
                htHDocSiblings = New Hashtable
                'We want to find all instances of a given class (sClass)
                Dim enm As IDictionaryEnumerator = InputClassInfos()(sClass).IdBlockFields.GetEnumerator
                ' The condition uses whichever ID-block field the enumerator yields first.
                enm.MoveNext()
                Dim alAllChildren As ArrayList = m_HDocObj.FindObjectInHdoc(sHierName, sClass, _
                                        New HdocCondition() {New HdocCondition(enm.Current.Key, ConditionType.SetOp, "")})

                ' Matched entries are later removed by RemoveFromSiblings; what remains is
                ' reported as deleted.
                For Each hoHDocChild As HObject In alAllChildren
                    htHDocSiblings.Add(Misc.MarshallKey(hoHDocChild), hoHDocChild)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks parent links from sClass's parent upward and returns True when sAncClass is found, so
    ''' a class is not its own ancestor; with PRODUCT &gt; ASSY &gt; PART, IsAncestor(PRODUCT, PART)
    ''' is True and IsAncestor(PART, PART) is False.
    ''' </summary>
    Private Function IsAncestor(sAncClass As String, sClass As String) As Boolean
        Dim ciClass As DBConvertedClassInfo
        Dim ciAnc As DBConvertedClassInfo

        ciAnc = m_DBConvInfo.GetDBConvertedClassByOutputName(sAncClass)
        ciClass = m_DBConvInfo.GetDBConvertedClassByOutputName(sClass)
        Do
            ciClass = m_DBConvInfo.GetParent(ciClass)
        Loop Until ciClass Is Nothing OrElse ciClass Is ciAnc
        ' When the walk ends at Nothing without meeting ciAnc, the result depends on whether ciAnc
        ' itself is Nothing.
        Return ciClass Is ciAnc

    End Function

    ''' <summary>
    ''' Returns output names of all classes whose ParentIndex equals the current class's
    ''' CurrentIndex; classes without an output name are left out.
    ''' </summary>
    Private Function GetChildrenClasses(sCurrClass As String) As ArrayList
        Dim alChildClasses As New ArrayList
        Dim iParentIndex As Integer = m_DBConvInfo.GetDBConvertedClassByOutputName(sCurrClass).CurrentIndex

        For Each ciToCheck As DBConvertedClassInfo In m_DBConvInfo.DBClassInfo
            If ciToCheck.ParentIndex = iParentIndex AndAlso ciToCheck.OutputClassName <> "" Then
                alChildClasses.Add(ciToCheck.OutputClassName)
            End If
        Next
        Return alChildClasses
    End Function

    ''' <summary>
    ''' Finds the database object by equality on every attribute returned by
    ''' Misc.GetObjectAttributes; the element must match at least one object, since the first hit is
    ''' indexed directly.
    ''' </summary>
    Private Function GetHObjectFromXML(xeCurrHO As XmlElement, sHierName As String) As HObject
        Dim alFieldsAndValues As New ArrayList
        Dim diInfo As DictionaryEntry
        Dim sClass As String = xeCurrHO.GetAttribute("Class")
        For Each diInfo In Misc.GetObjectAttributes(xeCurrHO, sClass, "", InputClassInfos())
            alFieldsAndValues.Add(New HdocCondition(CStr(diInfo.Key), ConditionType.EqualOp, CStr(diInfo.Value)))
        Next

        Return m_HDocObj.FindObjectInHdoc(sHierName, sClass, CType(alFieldsAndValues.ToArray(GetType(HdocCondition)), HdocCondition()))(0)
    End Function

    ''' <summary>
    ''' Exports a database object through an MSXML wrapper element, converts the result to a .NET
    ''' document and returns its first HObject; fForDel selects a different export mask.
    ''' </summary>
    Private Shared Function GetXmlFromHobject(hoHObjectFromHDoc As HObject, Optional fForDel As Boolean = False) As XmlElement
        Dim xdTmpObj As MSXML2.IXMLDOMDocument2 = New MSXML2.DOMDocument30()
        Dim xeRootElem As MSXML2.IXMLDOMElement

        Dim xdExported As XmlDocument
        'prepare wrapper doc

        xeRootElem = xdTmpObj.createElement("RootElem")
        xdTmpObj.appendChild(xeRootElem)

        'export object as root
        hoHObjectFromHDoc.ExportToXMLEx(xeRootElem, CInt(IIf(fForDel, HObjectExportXMLMasks.husags_Unknown, HObjectExportXMLMasks.husufresh_NoConstraints)))
        xdExported = Misc.ConvertMSXmlToNet(xdTmpObj)
        'return obect element
        Return CType(xdExported.SelectSingleNode("//HObject"), XmlElement)
    End Function

    ''' <summary>
    ''' Queries by the collected match values, plus a foreign-key condition first when the parent is
    ''' matched; a single hit is logged as info, and several hits go to the AskMatchObj event.
    ''' </summary>
    Private Function MatchByFields(hierarchyName As String, className As String, inputHobjectFields As Hashtable, xmlInputHobject As XmlElement, idFieldName As String, alMatch As ArrayList, isParentMatched As Boolean, hobjectHdocParent As HObject) As HObject
        Dim alFound As ArrayList
        Dim diInfo As DictionaryEntry
        Dim iIndex, iUpperBound As Integer

        If isParentMatched Then
            iUpperBound = inputHobjectFields.Count
        Else
            iUpperBound = inputHobjectFields.Count - 1
        End If
        ' VB sizes the array by upper bound: two values with a matched parent give three slots
        ' (FK, then both fields), and two values without give two slots.
        Dim conditions(iUpperBound) As HdocCondition
        iIndex = 0

        Dim hoFound As HObject
        Dim sFKF, sMsg As String

        If isParentMatched Then
            sFKF = m_HDocObj.GetForeignKeyFieldName(hierarchyName, className)
            conditions(iIndex) = New HdocCondition(sFKF, ConditionType.EqualOp, CStr(hobjectHdocParent.GetDBObject.GetKeyVal().GetRow().Item(1)))
            iIndex += 1
        End If

        For Each diInfo In inputHobjectFields
            conditions(iIndex) = New HdocCondition(CStr(diInfo.Key), ConditionType.EqualOp, CStr(diInfo.Value))
            iIndex += 1
        Next

        ' Hashtable enumeration order decides the order of the field conditions.
        alFound = m_HDocObj.FindObjectInHdoc(hierarchyName, className, conditions)
        Select Case alFound.Count
            Case 0
                hoFound = Nothing
            Case 1
                hoFound = CType(alFound(0), HObject)
                sMsg = "Object matched by fields other than GUID."
                LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.MatchByFields, sMsg, xmlInputHobject)
            Case Else
                ' The warning is logged only after the handler chose an object; if none was
                ' chosen, CallForEventForMatchedObjects has already thrown.
                hoFound = CallForEventForMatchedObjects(alFound, className, xmlInputHobject, idFieldName, alMatch)
                sMsg = "Matching by fields other than GUID return more than one object."
                LogHObject(ILogWriter.MessageType.WarningMessage, MessageId.MatchByFields, sMsg, xmlInputHobject)
        End Select

        Return hoFound
    End Function

    <CLSCompliant(False)>
    Public Function CallForEventForMatchedObjects(objectsFoundInHdocDB As ArrayList, className As String, xmlInputHobject As XmlElement, idFieldName As String, alMatch As ArrayList) As HObject
        Dim eaAsk As AskMatchedObjectEventArgs

        ' Cleared first so a choice from an earlier event can't be reused.
        Hobject = Nothing
        eaAsk = New AskMatchedObjectEventArgs(objectsFoundInHdocDB, className, xmlInputHobject, idFieldName, alMatch)

        Dim sMsg, sXmlId As String
        RaiseEvent AskMatchObj(Me, eaAsk)

        If Hobject Is Nothing Then
            ' The message needs the input's XML id, so the input element must carry that
            ' ObjectAttr.
            sXmlId = xmlInputHobject.SelectSingleNode("ObjectAttr[@Name='" & XmlIdName & "']").Attributes("Value").Value
            sMsg = "Matching by fields other than GUID. Object Class: {0}. Object XMLID: {1}. More than one object found in HyperDoc database."
            ThrowException(String.Format(CultureInfo.CurrentCulture, sMsg, className, sXmlId))
        End If

        Return Hobject
    End Function

    ''' <summary>
    ''' Finds the database object for one input object in up to three steps (GUID, key attributes,
    ''' extra match fields), sets its status, attaches the database branch, tracks siblings,
    ''' recurses into children and adds unmatched children as deleted.
    ''' </summary>
    Private Sub MatchObj(CmpObj As XmlComparer, xeInputHO As XmlElement, sHierName As String, hoHDocParent As HObject, htHDocSiblings As Hashtable, fIgnoreParent As Boolean, xeHDocParent As XmlElement)
        Dim alFound As ArrayList = Nothing
        Dim ciInfo As ClassInfo
        Dim fParentMatched, fParentNotMatched As Boolean
        Dim conditions As HdocCondition()
        Dim hoFound As HObject
        Dim htChildSiblings, htMatchValues As Hashtable
        Dim sClass, sFKF, sGUID As String
        Dim xeChild As XmlElement
        Dim xeHDocFound As XmlElement = Nothing

        htChildSiblings = Nothing
        ' Three parent cases: fIgnoreParent gives neither flag (top-level search by GUID or key
        ' alone); a known database parent sets fParentMatched; a parent that is new in the
        ' database sets fParentNotMatched.
        fParentMatched = Not (fIgnoreParent Or hoHDocParent Is Nothing)
        fParentNotMatched = Not fIgnoreParent And hoHDocParent Is Nothing
        hoFound = Nothing

        sClass = xeInputHO.GetAttribute("Class")
        ciInfo = InputClassInfos()(sClass)
        ' Without a GlobalIdFieldName the GUID step is skipped and matching starts with key
        ' attributes.
        If ciInfo.GlobalIdFieldName.Length > 0 Then
            sGUID = Misc.GetGuidValue(xeInputHO, ciInfo)
        Else
            sGUID = ""
        End If

        Dim alConditions As ArrayList
        Dim diInfo As DictionaryEntry
        Dim alMatch As ArrayList
        Dim sFieldName, sIdFieldName, sValue As String
        Dim xeAttr, xeFoundXml As XmlElement
        Dim cHDocKeys, cInputKeys As Microsoft.VisualBasic.Collection

        If sGUID.Length <> 0 Then
            If fParentMatched Or fParentNotMatched Then
                If fParentMatched Then
                    ' Without tracking or a preloaded table, the GUID is searched under the parent
                    ' in the database; otherwise only among the preloaded siblings, in memory.
                    If m_sToBeDeletedRootClass = "" Or htHDocSiblings Is Nothing Then
                        sFKF = m_HDocObj.GetForeignKeyFieldName(sHierName, sClass)
                        conditions = New HdocCondition() {New HdocCondition(ciInfo.GlobalIdFieldName, ConditionType.EqualOp, sGUID), _
                                                          New HdocCondition(sFKF, ConditionType.EqualOp, CStr(hoHDocParent.GetDBObject.GetKeyVal().GetRow().Item(1)))}
                        alFound = m_HDocObj.FindObjectInHdoc(sHierName, sClass, conditions)
                    Else
                        alFound = FindInAlreadyLoaded(htHDocSiblings, sGUID, ciInfo.GlobalIdFieldName)
                    End If
                    ' Several hits go to the duplicate handler, which either throws or skips; a
                    ' skipped element is detached, which the ParentNode test detects, and the
                    ' method stops.
                    Select Case alFound.Count
                        Case 0
                            hoFound = Nothing
                        Case 1
                            hoFound = CType(alFound(0), HObject)
                        Case Else
                            HandleGUIDDuplicatedInDB(xeInputHO, sGUID)
                            If xeInputHO.ParentNode Is Nothing Then
                                Exit Sub
                            End If
                    End Select
                End If

                ' The GUID is searched in the whole hierarchy when the parent is new or nothing
                ' was found under the matched parent.
                If fParentNotMatched Or hoFound Is Nothing Then
                    alFound = m_HDocObj.FindObjectInHdoc(sHierName, sClass, New HdocCondition() {New HdocCondition(ciInfo.GlobalIdFieldName, ConditionType.EqualOp, sGUID)})
                    Select Case alFound.Count
                        Case 0
                            hoFound = Nothing
                        Case 1
                            hoFound = CType(alFound(0), HObject)
                        Case Else
                            HandleGUIDDuplicatedInDB(xeInputHO, sGUID)
                            If xeInputHO.ParentNode Is Nothing Then
                                Exit Sub
                            End If
                    End Select
                    ' A hit here sits under another parent, so the bad-parent handling decides
                    ' between abort, skip and moving the object in the database.
                    If Not hoFound Is Nothing Then
                        HandleGUIDExistInDB(xeInputHO, sGUID, hoFound)
                        If xeInputHO.ParentNode Is Nothing Then
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' Top-level objects are searched by GUID alone.
                alFound = m_HDocObj.FindObjectInHdoc(sHierName, sClass, New HdocCondition() {New HdocCondition(ciInfo.GlobalIdFieldName, ConditionType.EqualOp, sGUID)})
                Select Case alFound.Count
                    Case 0
                        hoFound = Nothing
                    Case 1
                        hoFound = CType(alFound(0), HObject)
                    Case Else
                        HandleGUIDDuplicatedInDB(xeInputHO, sGUID)
                        If xeInputHO.ParentNode Is Nothing Then
                            Exit Sub
                        End If
                End Select
            End If
        End If

        ' Key step: equality on the attributes returned by Misc.GetObjectAttributes, restricted to
        ' the parent's children when the parent is matched.
        If hoFound Is Nothing Then
            alConditions = New ArrayList
            For Each diInfo In Misc.GetObjectAttributes(xeInputHO, sClass, "", InputClassInfos())
                alConditions.Add(New HdocCondition(CStr(diInfo.Key), ConditionType.EqualOp, CStr(diInfo.Value)))
            Next
            If fParentMatched Then
                sFKF = m_HDocObj.GetForeignKeyFieldName(sHierName, sClass)
                alConditions.Add(New HdocCondition(sFKF, ConditionType.EqualOp, CStr(hoHDocParent.GetDBObject.GetKeyVal().GetRow().Item(1))))
            End If
            alFound = m_HDocObj.FindObjectInHdoc(sHierName, sClass, CType(alConditions.ToArray(GetType(HdocCondition)), HdocCondition()))
            Select Case alFound.Count
                Case 0
                    hoFound = Nothing
                Case 1
                    hoFound = CType(alFound(0), HObject)
                Case Else
                    HandleDuplicatedKeyInDB(xeInputHO, sGUID)
                    If xeInputHO.ParentNode Is Nothing Then
                        Exit Sub
                    End If
            End Select

            ' A new parent with an existing key is a bad-parent conflict as well.
            If fParentNotMatched And Not hoFound Is Nothing Then
                HandleKeyExistInDB(xeInputHO, sGUID, hoFound)
                If xeInputHO.ParentNode Is Nothing Then
                    Exit Sub
                End If
            End If

            If hoFound Is Nothing Then
                ' Not found under a matched parent: the same key is searched without the foreign
                ' key, and a hit elsewhere is a bad-parent conflict.
                If fParentMatched Then
                    alConditions.Clear()
                    For Each diInfo In Misc.GetObjectAttributes(xeInputHO, sClass, "", InputClassInfos())
                        alConditions.Add(New HdocCondition(CStr(diInfo.Key), ConditionType.EqualOp, CStr(diInfo.Value)))
                    Next
                    alFound = m_HDocObj.FindObjectInHdoc(sHierName, sClass, CType(alConditions.ToArray(GetType(HdocCondition)), HdocCondition()))
                    Select Case alFound.Count
                        Case 0
                            hoFound = Nothing
                        Case 1
                            hoFound = CType(alFound(0), HObject)
                        Case Else
                            HandleDuplicatedKeyInDB(xeInputHO, sGUID)
                            If xeInputHO.ParentNode Is Nothing Then
                                Exit Sub
                            End If
                    End Select
                    If Not hoFound Is Nothing Then
                        HandleKeyExistInDB(xeInputHO, sGUID, hoFound)
                        If xeInputHO.ParentNode Is Nothing Then
                            Exit Sub
                        End If
                    End If
                End If

                ' Field matching is attempted only for top-level or matched-parent objects, and
                ' only when match fields are configured.
                If (fIgnoreParent Or fParentMatched) And Not m_htMatchFields Is Nothing Then
                    alMatch = New ArrayList
                    sIdFieldName = ""
                    htMatchValues = New Hashtable
                    ' The class name is looked up case-sensitively; the explicit-list mode stores
                    ' upper-cased class names.
                    If m_htMatchFields.Contains(sClass) Then
                        alMatch = CType(m_htMatchFields(sClass), ArrayList)
                        If alMatch.Count > 0 Then
                            For Each sFieldName In alMatch
                                ' Configured fields missing from the input are left out, so fewer
                                ' conditions are used.
                                xeAttr = CType(xeInputHO.SelectSingleNode("ObjectAttr[@Name='" & sFieldName & "']"), XmlElement)
                                If Not xeAttr Is Nothing Then
                                    sValue = xeInputHO.SelectSingleNode("ObjectAttr[@Name='" & sFieldName & "']").Attributes("Value").Value
                                    htMatchValues.Add(sFieldName, sValue)
                                End If
                            Next
                            ' The loop leaves the last ID-block key the enumerator yields; it is
                            ' handed to the event as the id field name.
                            For Each diInfo In ciInfo.IdBlockFields
                                sIdFieldName = CStr(diInfo.Key)
                            Next
                            hoFound = MatchByFields(sHierName, sClass, htMatchValues, xeInputHO, sIdFieldName, alMatch, fParentMatched, hoHDocParent)
                        End If
                    End If
                End If
            End If
        End If

        ' A database object whose key already belongs to another input object is refused; after
        ' the action handler returns, the input is treated as new.
        If Not hoFound Is Nothing Then
            xeFoundXml = GetXmlFromHobject(hoFound, False)
            If IsHOFoundKeyInXML(xeFoundXml, xeInputHO, sClass) Then
                HandleObjectAlreadyMatched(xeInputHO, GetMessageForMatchByFields(xeInputHO, xeFoundXml))
                hoFound = Nothing
            End If
        End If

        ' Not found by any step: the object is new.
        If hoFound Is Nothing Then
            xeInputHO.SetAttribute("Status", "add")
        Else
            ' The object is exported again for comparison and for the output tree.
            xeHDocFound = GetXmlFromHobject(hoFound, False)
            cInputKeys = Misc.GetKeyValuesCollection(xeInputHO, ciInfo).Result
            cHDocKeys = Misc.GetKeyValuesCollection(xeHDocFound, ciInfo).Result
            ' On differing keys, registered objects go through the key conflict handling; every
            ' object that stays in the input then gets its key replaced by the database key.
            If Not AreKeysEqual(cInputKeys, cHDocKeys, ciInfo) Then
                If IsRegistered(xeInputHO) Then
                    HandleErrKey(xeInputHO, cHDocKeys)
                    If xeInputHO.ParentNode Is Nothing Then
                        Exit Sub
                    End If
                End If
                Misc.ReplaceKeyInXml(xeInputHO, cInputKeys, sClass, ciInfo, cHDocKeys)
            End If

            ' Order: compare and set the status, attach the database branch (xeHDocFound becomes
            ' its node in the output tree), adjust TOBIS actions, remove the match from the
            ' siblings, then load this object's children for tracking.
            CompareObjects(CmpObj, xeInputHO, xeHDocFound)
            Append2HDocTreeXMLAndFixParents(CmpObj, xeHDocParent, xeHDocFound, hoFound, xeInputHO)
            FixTobisActions(xeInputHO, xeHDocFound)
            ' Entries left in the sibling table after all input siblings were matched become "del"
            ' elements.
            RemoveFromSiblings(htHDocSiblings, xeHDocFound)
            InitSiblingsIfNeeded(htChildSiblings, hoFound, htHDocSiblings, False)
        End If

        ' For a new object hoFound is Nothing, so its children take the parent-not-matched path.
        For Each xeChild In xeInputHO.SelectNodes("HObject")
            MatchObj(CmpObj, xeChild, sHierName, hoFound, htChildSiblings, False, xeHDocFound)
        Next

        ' Adds nothing unless InitSiblingsIfNeeded filled htChildSiblings for this object.
        AddNotMatchedChildrenAsDeleted(xeInputHO, htChildSiblings)

        If Not alFound Is Nothing Then
            alFound.Clear()
            alFound = Nothing
        End If
    End Sub

    ''' <summary>
    ''' True when the found object's key belongs to some other input object; the input's own key is
    ''' removed first, so matching one's own key returns False.
    ''' </summary>
    Private Function IsHOFoundKeyInXML(xeHOFound As XmlElement, xeInputHO As XmlElement, sClass As String) As Boolean
        Dim htAllInputKeys As Hashtable = Misc.GetAllKeys(xeInputHO, OutputClassInfos)

        'remove proper key
        htAllInputKeys.Remove(Misc.MarshallKey(xeInputHO, OutputClassInfos(sClass)))

        ' Keys are built with OutputClassInfos on both sides so they can be compared.
        Return htAllInputKeys.Contains(Misc.MarshallKey(xeHOFound, OutputClassInfos(sClass)))

    End Function

    ''' <summary>
    ''' The key built from the exported XML must equal the one Misc.MarshallKey produced from the
    ''' HObject when the table was filled; otherwise the entry stays and is later reported as
    ''' deleted.
    ''' </summary>
    Private Sub RemoveFromSiblings(htHDocSiblings As Hashtable, xeHDocFound As XmlElement)
        If Not IsNothing(htHDocSiblings) Then
            htHDocSiblings.Remove(Misc.MarshallKey(xeHDocFound, InputClassInfos))
        End If
    End Sub

    ''' <summary>
    ''' Builds the already-matched message: the ID-block values of the found database object select
    ''' the input object that already holds them, and the non-empty attributes of both are listed,
    ''' the database object first.
    ''' </summary>
    Private Function GetMessageForMatchByFields(xeInputHO As XmlElement, xeHOFound As XmlElement) As String
        Dim sMsgHDoc, sMsgInput As String
        Dim di As DictionaryEntry
        Dim sXpathHObject As String = "//HObject["
        Dim xeFoundByKey As XmlElement

        sMsgHDoc = ""
        sMsgInput = ""
        'evaluate Xpath to find HObject
        For Each di In OutputClassInfos(xeInputHO.Attributes("Class").Value).IdBlockFields
            ' Conditions are joined with " and " after the first one.
            If sXpathHObject <> "//HObject[" Then
                sXpathHObject += " and "
            End If
            ' Each ID-block entry's value is the relative path under which that attribute is
            ' sought in the found object.
            xeFoundByKey = CType(xeHOFound.SelectSingleNode(di.Value & "/ObjectAttr[@Name='" & di.Key & "']"), XmlElement)

            sXpathHObject += "ObjectAttr[@Name='" & di.Key & "' and @Value=" & Misc.Quote4XmlSelect(xeFoundByKey.GetAttribute("Value")) & "]"
        Next

        sXpathHObject += "]"

        ' The XPath starts with //, so the search covers the whole input document, not only
        ' xeInputHO.
        For Each xn As XmlNode In xeInputHO.SelectSingleNode(sXpathHObject).SelectNodes("ObjectAttr")
            If xn.Attributes("Value").Value <> "" Then
                sMsgInput += xn.Attributes("Name").Value & ": " & xn.Attributes("Value").Value & vbCrLf
            End If
        Next

        For Each xn As XmlNode In xeHOFound.SelectNodes("ObjectAttr")
            If xn.Attributes("Value").Value <> "" Then
                sMsgHDoc += xn.Attributes("Name").Value & ": " & xn.Attributes("Value").Value & vbCrLf
            End If
        Next
        Return "Object from HyperDoc has been already matched to other object. " & vbCrLf & _
                "Object: " & vbCrLf & sMsgHDoc & "has been already matched to object:" & vbCrLf & _
                sMsgInput
    End Function

    ''' <summary>
    ''' Compares ID-block values by field name, so order inside the collections doesn't matter:
    ''' {CODE:1, NAME:x} equals {NAME:x, CODE:1}; different counts or an empty ID block give False.
    ''' </summary>
    Private Shared Function AreKeysEqual(ByVal collectionA As Microsoft.VisualBasic.Collection, ByVal collectionB As Microsoft.VisualBasic.Collection, classInfo As ClassInfo) As Boolean
        ' allow even for identity block with different order
        Dim fAreEqual As Boolean = False 'actually redundant assignment because of boolean default value
        Dim sFieldName As String

        If collectionA.Count = collectionB.Count Then
            Try
                For Each sFieldName In classInfo.IdBlockFields.Keys
                    ' The loop stops at the first differing field.
                    fAreEqual = collectionA(sFieldName) = collectionB(sFieldName)
                    If Not fAreEqual Then
                        Exit For
                    End If
                Next
            Catch nre As NullReferenceException
                'missing one attribute returns Nothing and gets cause equality operator throws exception
                fAreEqual = False
            End Try
        End If
        Return fAreEqual
    End Function

    ''' <summary>
    ''' TStat equal to "reg", ignoring case, marks a registered object; a missing attribute gives
    ''' False.
    ''' </summary>
    Private Shared Function IsRegistered(xeInputHO As XmlElement) As Boolean
        Return String.Compare(xeInputHO.GetAttribute("TStat"), "reg", True, CultureInfo.CurrentCulture) = 0
    End Function

    ''' <summary>
    ''' Prepares the database object for import under the input's parent: it is exported into the
    ''' input's HDocDatabase as an "upd" object under ObjectTypes/ObjectType, its foreign key is set
    ''' to the input parent's value, and other non-key attributes take the input's values where
    ''' present.
    ''' </summary>
    Private Function MoveObjectInDBToDifferentParent(xeInputHObj As XmlElement, ByRef hoHDocFound As HObject) As Boolean
        Dim sKey, sMsg As String
        Dim xeExported As XmlElement
        Dim xdTmpHObjectFromHdoc As XmlElement
        Dim xeHLKeyFromXml, xeHLTemp, xeHOTempImp, xeHDocDatabase As XmlElement

        Dim xnAttr As XmlNode

        Try
            'export data from HyperDoc which will be imported later
            xeHDocDatabase = CType(xeInputHObj.SelectSingleNode("//HDocDatabase"), XmlElement)

            ' The export goes through MSXML conversion, and the result is marked "upd" before it
            ' is placed in the input.
            xeExported = Misc.ConvertMSXmlToNet(hoHDocFound.GetDBObject().ExportToXML(Misc.ConvertNetToMSXml(xeHDocDatabase), 1))
            xeExported.SetAttribute("Status", "upd")

            xeHOTempImp = CType(xeHDocDatabase.OwnerDocument.CreateNode(XmlNodeType.Element, "", "ObjectTypes", ""), XmlElement)
            xeHDocDatabase.AppendChild(xeHOTempImp)

            xeHLTemp = CType(xeHDocDatabase.OwnerDocument.CreateNode(XmlNodeType.Element, "", "ObjectType", ""), XmlElement)
            ' The ObjectType goes under the first ObjectTypes child of HDocDatabase.
            xeHDocDatabase.SelectSingleNode("ObjectTypes").AppendChild(xeHLTemp)
            xeHLTemp.SetAttribute("Name", Misc.CanonicalForm(hoHDocFound.GetClass.GetName))

            xdTmpHObjectFromHdoc = CType(xeHDocDatabase.OwnerDocument.ImportNode(xeExported, True), XmlElement)
            xeHLTemp.AppendChild(xdTmpHObjectFromHdoc)

            ' get the name of the foreign key field and its value within the mail document
            sKey = m_HDocObj.GetForeignKeyFieldName(hoHDocFound.GetTree.GetTreeDef.GetName, Misc.CanonicalForm(hoHDocFound.GetClass.GetName))
            xeHLKeyFromXml = CType(xdTmpHObjectFromHdoc.SelectSingleNode("ObjectAttr[@Name='" & sKey & "']"), XmlElement)
            ' The input's parent element must carry an ObjectAttr with the same foreign-key name;
            ' its value becomes the new parent reference.
            xeHLKeyFromXml.SetAttribute("Value", xeInputHObj.SelectSingleNode("../ObjectAttr[@Name='" & sKey & "']/@Value").Value)

            'remove not keys from HDocToImport
            For Each xnAttr In xdTmpHObjectFromHdoc.SelectNodes("ObjectAttr")
                ' The primary key keeps its database value; other attributes are overwritten only
                ' when the input has them.
                If xnAttr.Attributes("Name").Value <> hoHDocFound.GetDBObject.GetKeyVal.GetKeyDef.GetName Then
                    If Not xeInputHObj.SelectSingleNode("ObjectAttr[@Name='" & _
                                                               xnAttr.Attributes("Name").Value & _
                                                               "']/@Value") Is Nothing Then
                        xnAttr.Attributes("Value").Value = _
                              xeInputHObj.SelectSingleNode("ObjectAttr[@Name='" & _
                                                            xnAttr.Attributes("Name").Value & _
                                                            "']/@Value").Value
                    End If
                End If
            Next
        Catch xmle As XmlException
            ' An XmlException removes the input object with its children, logs the skip and
            ' returns False.
            Misc.RemoveHobject(xeInputHObj, InputClassInfos)
            sMsg = "Object (and all its children) was skipped."
            LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.ObjectSkipped, sMsg, xeInputHObj)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' GUID found under a different parent; handled as a bad-parent conflict.
    ''' </summary>
    Private Sub HandleGUIDExistInDB(xeInputHObj As XmlElement, sGUID As String, ByRef hoHDocFound As HObject)
        HandleErrBadParent(xeInputHObj, _
                            String.Format(CultureInfo.CurrentCulture, "GUID '{0}' was found in HyperDoc database although object was identified as new (probably as a result of manual matching of one of ancestors).", _
                                          sGUID) _
                    , sGUID _
                    , hoHDocFound)
    End Sub

    ''' <summary>
    ''' Key found under a different parent; handled the same way as a GUID found there.
    ''' </summary>
    Private Sub HandleKeyExistInDB(xeInputHObj As XmlElement, sGUID As String, ByRef hoHDocFound As HObject)
        HandleErrBadParent(xeInputHObj, _
                            String.Format(CultureInfo.CurrentCulture, "Key for object with GUID '{0}' was found in HyperDoc database although object was identified as new (probably as a result of manual matching of one of ancestors).", _
                                          sGUID) _
                    , sGUID _
                    , hoHDocFound)
    End Sub

    ''' <summary>
    ''' Offers Abort, Skip and reparenting; Actions returns the choice for the BadParent event in
    ''' the context set here.
    ''' </summary>
    Private Sub HandleErrBadParent(xeInputHObj As XmlElement, sMsg As String, sGUID As String, ByRef hoHDocFound As HObject)
        Dim sActionList As Hashtable = New Hashtable
        LogHObject(ILogWriter.MessageType.ErrorMessage, MessageId.BadParent, String.Format(CultureInfo.CurrentCulture, sMsg, sGUID), xeInputHObj)
        sActionList.Add(ActionDispatcher.Action.Abort, "Abort")
        sActionList.Add(ActionDispatcher.Action.Skip, "Skip")
        sActionList.Add(ActionDispatcher.Action.FixDB, "Reparent object in DB")

        'Get the action and execute them
        Actions.Context = New ContextForEvent(InputClassInfos, xeInputHObj, "", sMsg, sActionList)

        ' Abort and unknown actions throw; Skip detaches the input; FixDB leaves it in place, so
        ' the caller goes on with the found object.
        Select Case Actions(EventId.BadParent.ToString)
            Case ActionDispatcher.Action.Abort
                ThrowException(sMsg)
            Case ActionDispatcher.Action.Skip
                Misc.RemoveHobject(xeInputHObj, InputClassInfos)
                Dim s As String = "Object (and all its children) was skipped."
                LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.ObjectSkipped, s, xeInputHObj)
                Exit Sub
            Case ActionDispatcher.Action.FixDB
                ' The success message is logged only when the export preparation succeeded.
                If MoveObjectInDBToDifferentParent(xeInputHObj, hoHDocFound) Then 'here we have deficiency for multiparent
                    Dim s As String = "Object found in DB with ID '{0}' will be moved to proper parent."
                    LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.BadParent, String.Format(CultureInfo.CurrentCulture, s, hoHDocFound.GetDBObject.GetKeyVal.GetRow.Item(1)), xeInputHObj)
                End If
            Case Else
                ThrowException(String.Format(CultureInfo.CurrentCulture, "Supplied action not valid for '{0}' event.", EventId.BadParent.ToString))
        End Select
    End Sub

    ''' <summary>
    ''' Several database objects share the GUID; only abort or skip are offered.
    ''' </summary>
    Private Sub HandleGUIDDuplicatedInDB(xeInputHObj As XmlElement, sGUID As String)
        HandleErrBySkipOnly(xeInputHObj, MessageId.GUIDDuplicatedInDB _
                                          , String.Format(CultureInfo.CurrentCulture, "More than one object with GUID '{0}' found in HyperDoc database.", _
                                                          sGUID) _
                                          , EventId.DuplicatedGuidInDB)
    End Sub

    ''' <summary>
    ''' Several database objects share the key; only abort or skip are offered.
    ''' </summary>
    Private Sub HandleDuplicatedKeyInDB(xeInputHObj As XmlElement, sGUID As String)
        HandleErrBySkipOnly(xeInputHObj, MessageId.DuplicatedKeysInDB _
                                          , String.Format(CultureInfo.CurrentCulture, "Duplicate keys found in HyperDoc database.", _
                                                          sGUID) _
                                          , EventId.DuplicatedKeysInDB)
    End Sub

    ''' <summary>
    ''' Logs the error, offers Abort and Skip for event ev, and either throws or detaches the input;
    ''' callers detect the skip by a Nothing ParentNode.
    ''' </summary>
    Private Sub HandleErrBySkipOnly(xeInputHObj As XmlElement, mi As MessageId, sMsg As String, ev As EventId)
        Dim sActionList As Hashtable = New Hashtable
        LogHObject(ILogWriter.MessageType.ErrorMessage, mi, sMsg, xeInputHObj)
        sActionList.Add(ActionDispatcher.Action.Abort, "Abort")
        sActionList.Add(ActionDispatcher.Action.Skip, "Skip")

        'Get the action and execute them
        Actions.Context = New ContextForEvent(InputClassInfos, xeInputHObj, "", sMsg, sActionList)

        Select Case Actions(ev.ToString)
            Case ActionDispatcher.Action.Abort
                ThrowException(sMsg)
            Case ActionDispatcher.Action.Skip
                Misc.RemoveHobject(xeInputHObj, InputClassInfos)
                Dim s As String = "Object (and all its children) was skipped."
                LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.ObjectSkipped, s, xeInputHObj)
                Exit Sub
            Case Else
                ThrowException(String.Format(CultureInfo.CurrentCulture, "Supplied action not valid for '{0}' event.", ev.ToString))
        End Select
    End Sub

    ''' <summary>
    ''' Handles an ID block that differs from the database; the extra choice records the database ID
    ''' block in TOBISActions, and the caller still replaces the input key afterwards.
    ''' </summary>
    Private Sub HandleErrKey(xeInputHObj As XmlElement, cHDocKeys As Microsoft.VisualBasic.Collection)
        Dim sActionList As Hashtable = New Hashtable
        Dim s As String = String.Format(CultureInfo.CurrentCulture, "ID block in XML does not match one in HDoc DB.")
        LogHObject(ILogWriter.MessageType.ErrorMessage, MessageId.WrongKey, s, xeInputHObj)
        sActionList.Add(ActionDispatcher.Action.Abort, "Abort")
        sActionList.Add(ActionDispatcher.Action.Skip, "Skip")
        sActionList.Add(ActionDispatcher.Action.FixTobis, "Fix in TOBIS")

        'Get the action and execute them
        Actions.Context = New ContextForEvent(InputClassInfos, xeInputHObj, "", s, sActionList)

        ' Skip detaches the input; FixTobis keeps it and records the database keys.
        Select Case Actions(EventId.WrongKey.ToString)
            Case ActionDispatcher.Action.Abort
                ThrowException(s)
            Case ActionDispatcher.Action.Skip
                Misc.RemoveHobject(xeInputHObj, InputClassInfos)
                s = "Object (and all its children) was skipped."
                LogHObject(ILogWriter.MessageType.InfoMessage, MessageId.ObjectSkipped, s, xeInputHObj)
                Exit Sub
            Case ActionDispatcher.Action.FixTobis
                FixIdBlockInTobis(xeInputHObj, cHDocKeys)
            Case Else
                ThrowException(String.Format(CultureInfo.CurrentCulture, "Supplied action not valid for '{0}' event.", EventId.WrongKey.ToString))
        End Select
    End Sub

    ''' <summary>
    ''' Skip is shown as "Set as 'New'" and does nothing here; MatchObj then clears the found object
    ''' so the input becomes "add".
    ''' </summary>
    Private Sub HandleObjectAlreadyMatched(xeInputHObj As XmlElement, sMsg As String)
        Dim sActionList As Hashtable = New Hashtable
        LogHObject(ILogWriter.MessageType.WarningMessage, MessageId.ObjectAlreadyMatched, sMsg, xeInputHObj)
        sActionList.Add(ActionDispatcher.Action.Abort, "Abort")
        sActionList.Add(ActionDispatcher.Action.Skip, "Set as 'New'")

        'Get the action and execute them
        Actions.Context = New ContextForEvent(InputClassInfos, xeInputHObj, String.Empty, sMsg, sActionList)

        Select Case Actions(EventId.ObjectAlreadyMatched.ToString)
            Case ActionDispatcher.Action.Abort
                ThrowException(sMsg)
            ' No action here; the caller treats the input as new.
            Case ActionDispatcher.Action.Skip
            Case Else
                ThrowException( _
                                String.Format(CultureInfo.CurrentCulture, "Supplied action not valid for '{0}' event.", EventId.ObjectAlreadyMatched.ToString))
        End Select
    End Sub

    ''' <summary>
    ''' Reuses a TOBISActions element already in the document; otherwise it creates one under the
    ''' root element, which must be named LANMELIXNodeInput. ProcessRaw and DoMatching reset
    ''' m_xeFixInTOBIS first, so an element from an earlier document is never reused.
    ''' </summary>
    Private Sub InitTOBISActions(xd As XmlDocument)
        If m_xeFixInTOBIS Is Nothing Then
            m_xeFixInTOBIS = CType(xd.SelectSingleNode("//TOBISActions"), XmlElement)
            If m_xeFixInTOBIS Is Nothing Then
                'create XML place holders for our modifications
                m_xeFixInTOBIS = xd.CreateElement("TOBISActions")
                Dim xeRoot As XmlElement
                xeRoot = CType(xd.SelectSingleNode("LANMELIXNodeInput"), XmlElement)
                xeRoot.AppendChild(m_xeFixInTOBIS)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records in TOBISActions that the source ID block must be replaced by the database keys: one
    ''' Object entry per GUID carries XMLID and GUID, and its output ID block is rebuilt each time.
    ''' </summary>
    Private Sub FixIdBlockInTobis(xeHObject As XmlElement, cHDocKeys As Microsoft.VisualBasic.Collection)
        Dim sMsg As String = "ID block for object with GUID '{0}' submitted to be fixed in TOBIS according HyperDoc database."
        Dim sClass As String = xeHObject.GetAttribute("Class")
        Dim ciInfo As ClassInfo = InputClassInfos()(sClass)
        Dim sXMLID As String = GetXmlIdValue(xeHObject)
        Dim sGUID As String = Misc.GetGuidValue(xeHObject, ciInfo)

        ' An existing entry for the GUID is reused, so repeated calls for the same GUID keep one
        ' entry.
        Dim xeChange As XmlElement = CType(m_xeFixInTOBIS.SelectSingleNode("Object[@GUID='" & sGUID & "']"), XmlElement)
        If xeChange Is Nothing Then
            xeChange = m_xeFixInTOBIS.OwnerDocument.CreateElement("Object")
            xeChange.SetAttribute("XMLID", sXMLID)
            xeChange.SetAttribute("GUID", sGUID)
            m_xeFixInTOBIS.AppendChild(xeChange)
        End If

        'remove all previously defined ID blocks as to be fixed - keep only one
        Dim xeTmp As XmlElement = CType(xeChange.SelectSingleNode("IDBlock[@Output='1']"), XmlElement)
        ' Only the IDBlock marked Output="1" is replaced; other IDBlock children stay.
        If Not xeTmp Is Nothing Then
            xeTmp.ParentNode.RemoveChild(xeTmp)
        End If

        ' The new ID block is built from the database keys in the TOBIS domain of the input class
        ' infos.
        Misc.BuildPostponedRegisteredListIdBlock(xeChange, sClass, cHDocKeys, InputClassInfos, InputClassInfos.TobisDomain, True, True)

        'Write message about fixing ID block for sGUID
        LogHObject(ILogWriter.MessageType.WarningMessage, MessageId.WrongCommit, String.Format(CultureInfo.CurrentCulture, sMsg, sGUID), xeHObject)
    End Sub

    ''' <summary>
    ''' Attaches the database counterpart to the output tree. Under the output Hierarchy it exports
    ''' the object with its ancestors and merges that chain into the existing tree; below that it
    ''' just imports the element. Both ByRef arguments come back pointing at the object's node in
    ''' the output tree and at its parent.
    ''' </summary>
    Private Sub Append2HDocTreeXMLAndFixParents(CmpObj As XmlComparer, ByRef xeHDocParent As XmlElement, ByRef xeHDocHObj As XmlElement, hObj As HObject, xeInputHObj As XmlElement)
        Dim lExpXMLMask As Long
        Dim xeExported As MSXML2.IXMLDOMElement
        Dim rTmp As XmlElement
        Dim xdToImp As New MSXML2.DOMDocument30

        'check whether hObj is registered list, in this case we need to read all registered list
        If xeHDocParent.Name = "Hierarchy" Then
            ' Top-level objects are exported together with their database ancestors, so the output
            ' keeps the full path from ROOT.
            lExpXMLMask = HObjectExportXMLMasks.husufresh_NoConstraints

            xeExported = m_HDocObj.ExportObjectsToXml(xdToImp, hObj, 0, -1, lExpXMLMask)

            ' The exported chain starts at the first HObject under its Hierarchy.
            rTmp = CType(Misc.ConvertMSXmlToNet(xeExported).SelectSingleNode("//Hierarchy/HObject"), XmlElement)

            'append into Tree
            Dim xeParent As XmlElement = xeHDocParent
            Dim xeChild As XmlElement = rTmp
            Dim res As XmlElement = CType(xeHDocParent.SelectSingleNode("HObject"), XmlElement)
            Dim resImp As XmlElement

            ' Walks down the existing tree and the new chain in step while the nodes hold the same
            ' attributes; at each level only the first HObject child is compared.
            While Not res Is Nothing AndAlso AreSame(res, xeChild)

                ' Reaching an existing node of the object's own class means it is already in the
                ' tree; that node is reused and nothing is imported.
                If String.Compare(res.GetAttribute("Class"), Misc.CanonicalForm(hObj.GetClass.GetName), True, CultureInfo.CurrentCulture) = 0 Then
                    xeHDocHObj = res
                    xeHDocParent = CType(xeHDocHObj.ParentNode, XmlElement)
                    Exit Sub
                End If

                xeParent = res
                res = CType(res.SelectSingleNode("HObject"), XmlElement)
                xeChild = CType(xeChild.SelectSingleNode("HObject"), XmlElement)

            End While

            ' The rest of the chain is imported under the deepest node that was the same.
            resImp = CType(xeParent.AppendChild(xeHDocParent.OwnerDocument.ImportNode(xeChild, True)), XmlElement)
            ' The first HObject without HObject children in the imported part is taken as the
            ' object itself.
            xeHDocHObj = CType(resImp.SelectSingleNode("descendant-or-self::HObject[not(HObject)]"), XmlElement)
            ' Ancestors imported with the chain are then compared with the input's ancestors by
            ' FixCompStatus, so their statuses are set too.
            xeHDocParent = CType(xeHDocHObj.ParentNode, XmlElement)

            'recursively cal this function to fix parents
            FixCompStatus(CmpObj, xeHDocParent, CType(xeInputHObj.ParentNode, XmlElement))
        Else
            ' Below the top level, the exported element itself is imported under the given parent.
            xeHDocHObj = CType(xeHDocParent.AppendChild(xeHDocParent.OwnerDocument.ImportNode(xeHDocHObj, True)), XmlElement)
        End If
    End Sub

    ''' <summary>
    ''' Two elements are the same when Misc.GetObjectAttributes (called with False) yields the same
    ''' number of entries with equal values; the classes must match, ignoring case, or an internal
    ''' error is thrown.
    ''' </summary>
    Private Function AreSame(xe1 As XmlElement, xe2 As XmlElement) As Boolean
        Dim fSame As Boolean = False
        Dim sClass As String = xe1.GetAttribute("Class")
        If String.Compare(sClass, xe2.GetAttribute("Class"), True, CultureInfo.CurrentCulture) <> 0 Then
            ' should not happen
            ThrowException("Internal error: 'AreSame' called for objects of different classes.")
        End If
        Dim ht1 As Hashtable = Misc.GetObjectAttributes(xe1, sClass, "", InputClassInfos, False)
        Dim ht2 As Hashtable = Misc.GetObjectAttributes(xe2, sClass, "", InputClassInfos, False)
        Dim diInfo As DictionaryEntry

        If ht1.Count = ht2.Count Then
            fSame = True
            For Each diInfo In ht1
                If ht2.Item(diInfo.Key) <> diInfo.Value Then
                    fSame = False
                    Exit For
                End If
            Next
        End If

        Return fSame
    End Function

    ''' <summary>
    ''' Walks up the input and output trees in step: each pair is compared, the parents are handled
    ''' next, and TOBIS actions for this level run last, so actions are adjusted from the top
    ''' ancestor downward.
    ''' </summary>
    Private Sub FixCompStatus(CmpObj As XmlComparer, xeHDocHObj As XmlElement, xeInputHObj As XmlElement)
        Dim sClass As String = xeHDocHObj.GetAttribute("Class")
        If String.Compare(sClass, xeInputHObj.GetAttribute("Class"), True, CultureInfo.CurrentCulture) <> 0 Then
            ' should not happen
            ThrowException("Internal error: 'FixCompStatus' called for objects of different classes.")
        End If
        'is it root
        If String.Compare(sClass, "Root", True, CultureInfo.CurrentCulture) = 0 Then
            ' The walk stops at Root, ignoring case, which never gets a comparison.
            Exit Sub
        End If

        CompareObjects(CmpObj, xeInputHObj, xeHDocHObj)

        'recursively cal this function to fix parents
        FixCompStatus(CmpObj, CType(xeHDocHObj.ParentNode, XmlElement), CType(xeInputHObj.ParentNode, XmlElement))

        'fix Tobis Actions
        FixTobisActions(xeInputHObj, xeHDocHObj)

    End Sub

    ''' <summary>
    ''' Sets Sel="1" and the status. Options, disabled updates and equal objects get "unc", with
    ''' input values overwritten by database values. Otherwise "upd", with each value chosen by
    ''' comparer.ChooseValue.
    ''' </summary>
    Private Sub CompareObjects(comparer As XmlComparer, xmlInputHobject As XmlElement, xmlHdocHobject As XmlElement)
        Dim sActionHD As String
        Dim sElemValInInpHDoc As String
        Dim sElemNameInInpXML As String
        Dim sElemValInHdokument As String
        Dim xeFound As XmlElement

        xmlInputHobject.SetAttribute("Sel", "1")
        ' Opt="1" forces "unc" even when the objects differ.
        Dim fIsOption As Boolean = xmlInputHobject.GetAttribute("Opt") = "1"

        Dim sClass As String = xmlInputHobject.GetAttribute("Class")
        ' AndAlso stops early: updates are checked only for non-options, and Compare runs only
        ' when updates are enabled, so differing objects stay "unc" when updates are off.
        If Not fIsOption AndAlso IsObjectUpdateEnabled() AndAlso Not comparer.Compare(xmlInputHobject.CreateNavigator.Select("."), xmlHdocHobject.CreateNavigator.Select(".")) Then
            sActionHD = "upd"

            For Each xeAttrFromInput As XmlElement In xmlInputHobject.SelectNodes("ObjectAttr")
                sElemNameInInpXML = xeAttrFromInput.GetAttribute("Name")
                sElemValInInpHDoc = xeAttrFromInput.GetAttribute("Value")
                xeFound = CType(xmlHdocHobject.SelectSingleNode("ObjectAttr[@Name='" & sElemNameInInpXML & "']"), XmlElement)
                If xeFound Is Nothing Then
                    sElemValInHdokument = ""
                Else
                    sElemValInHdokument = xeFound.GetAttribute("Value")
                End If
                ' A field missing on the database side is passed to ChooseValue as an empty
                ' string.
                xeAttrFromInput.SetAttribute("Value", comparer.ChooseValue(sClass, sElemNameInInpXML, sElemValInInpHDoc, sElemValInHdokument))
            Next

        Else
            sActionHD = "unc"

            For Each xeAttr As XmlElement In xmlInputHobject.SelectNodes("ObjectAttr")
                sElemNameInInpXML = xeAttr.GetAttribute("Name")
                sElemValInInpHDoc = xeAttr.GetAttribute("Value")
                xeFound = CType(xmlHdocHobject.SelectSingleNode("ObjectAttr[@Name='" & sElemNameInInpXML & "']"), XmlElement)
                If Not xeFound Is Nothing Then
                    sElemValInHdokument = xeFound.GetAttribute("Value")
                    ' Input attributes missing on the database side keep their input value.
                    xeAttr.SetAttribute("Value", sElemValInHdokument)
                End If
            Next
        End If

        xmlInputHobject.SetAttribute("Status", sActionHD)

    End Sub

    ''' <summary>
    ''' Same field as ExportedXml; assigning it changes the tree DoMatching appends into.
    ''' </summary>
    Public Property HdocSubtree() As XmlElement
        Get
            Return m_xeHDocXML
        End Get
        Set(ByVal Value As XmlElement)
            m_xeHDocXML = Value
        End Set
    End Property

    ''' <summary>
    ''' Same export with documents left out.
    ''' </summary>
    Public Function ExportHdocSubtree(inputHobjectXml As HobjectXml, exportRootObject As ObjectInfo, objectOnly As Boolean, downLevels As Long, upLevels As Long) As XmlElement
        Return ExportHdocSubtree(inputHobjectXml, exportRootObject, objectOnly, downLevels, upLevels, False)
    End Function

    Public Function ExportHdocSubtree(inputHobjectXml As HobjectXml, exportRootObject As ObjectInfo, objectOnly As Boolean, downLevels As Long, upLevels As Long, exportDocuments As Boolean) As XmlElement
        ' Delegates to the connection's Export with every argument passed unchanged.
        Return m_HDocObj.Export(inputHobjectXml, exportRootObject, objectOnly, downLevels, upLevels, exportDocuments)
    End Function

    ''' <summary>
    ''' Wraps both trees as Compare/Data1 and Compare/Data2 and runs the stylesheet loaded in
    ''' InitConfig. A comparer is passed as extension object, and the update flag and XML id name as
    ''' parameters. Any failure is wrapped in LanmelixException.
    ''' </summary>
    Public Function XmlCompare(inputXml As XmlElement, exportXml As XmlElement) As XmlElement
        Dim xd As New XmlDocument
        Dim xdTmp As New XmlDocument
        Dim o_XslArgList As New Xsl.XsltArgumentList
        Dim CmpObj As New XmlComparer(XmlIdName, m_sDocDateField, m_DBConvInfo)

        ' The stylesheet sees the input under Compare/Data1 and the exported data under
        ' Compare/Data2.
        Dim re As XmlElement = CType(xdTmp.AppendChild(xdTmp.CreateElement("Compare")), XmlElement)
        re.AppendChild(xdTmp.CreateElement("Data1")).AppendChild(xdTmp.ImportNode(inputXml, True))
        re.AppendChild(xdTmp.CreateElement("Data2")).AppendChild(xdTmp.ImportNode(exportXml, True))

        ' The stylesheet reaches CmpObj through the extension-object namespace registered here.
        o_XslArgList.AddExtensionObject("http://torvirio.com/namespaces/xsl-lanmelix-supp-script", CmpObj)
        ' obj_imp carries the result of IsObjectUpdateEnabled at call time.
        o_XslArgList.AddParam("obj_imp", "", IsObjectUpdateEnabled())
        o_XslArgList.AddParam("XMLID_name", "", XmlIdName)

        Try
            Dim o_xNReader As New XmlNodeReader(xdTmp)
            Dim xpnavDoc As New XPath.XPathDocument(o_xNReader)
            Dim strbr As New Text.StringBuilder
            ' The output is written to a string and parsed again, so it must be a well-formed
            ' document with one root.
            Dim xwr As XmlWriter = XmlWriter.Create(strbr)

            'Write to the XML document using the Xsl transformation.
            m_xt.Transform(xpnavDoc, o_XslArgList, xwr)
            xwr.Flush()

            xd.LoadXml(strbr.ToString())

        Catch xx As Exception
            ' Any failure, during transformation or parsing, is wrapped with the original
            ' exception as inner exception.
            Throw New LanmelixException("XSL transformation has failed.", xx)
        End Try
        ' Logged only when the transformation succeeded.
        Write2Log(ILogWriter.MessageType.InfoMessage, MessageId.ActionEnd, "Comparing data is finished.")

        Return xd.DocumentElement

    End Function

    ''' <summary>
    ''' Exports the database children of xmlHobject's parent: one level down, none up, objects only,
    ''' with the parent identified by its key field and value.
    ''' </summary>
    Public Function ReadSiblings(xmlHobject As XmlElement, xmlHobjectTree As XmlElement) As XmlElement
        Dim xeParent As XmlElement = CType(xmlHobject.ParentNode, XmlElement)

        Dim sParentClass As String = xeParent.GetAttribute("Class")

        ' The key field name is taken from the connection for the parent's class.
        Dim sParentAttr As String = m_HDocObj.GetKeyFieldName(sParentClass)
        Dim sParentVal As String = Misc.GetObjectAttributeValue(xeParent, sParentAttr)
        ' A parent without a key value is looked up with "1".
        If sParentVal = "" Then
            sParentVal = "1"
        End If
        ' is xmlHobjectTree same message as xmlHobject in method call?
        Dim hoiInput As New HobjectXml(xmlHobjectTree)

        Return ExportHdocSubtree(hoiInput, New ObjectInfo(sParentClass, sParentAttr, sParentVal), True, 1, 0)
    End Function

    ''' <summary>
    ''' The configured value is the default; when a context element exists, its UpdateObjects
    ''' property overrides it, for example "False" turns updates off.
    ''' </summary>
    Private Function IsObjectUpdateEnabled() As Boolean
        Dim f As Boolean = m_fUpdateObjects
        'get "UpdateObjects" property and compare objects
        If Not (ContextElement Is Nothing) Then
            ' On Error Resume Next skips a failing lookup or CBool conversion, so f keeps the
            ' configured value.
            On Error Resume Next
            f = CBool(Misc.GetPropertyInContext(ContextElement.OwnerDocument, "UpdateObjects"))
        End If
        Return f
    End Function

    ''' <summary>
    ''' Every error raised through here is a LanmelixException with this message only.
    ''' </summary>
    Private Shared Sub ThrowException(sMsg As String)
        Throw New LanmelixException(sMsg)
    End Sub

    ' commit 'sel' into TOBIS if action is specified
    Private Sub FixTobisActions(xeInpHO As XmlElement, xeHDocHO As XmlElement)
        ' Adjusts the TOBISActions entry recorded for this input object so that it refers to the
        ' database object's GUID.
        Dim xeFix As XmlElement
        Dim sGUIDInp As String
        Dim sGUIDHdoc As String
        Dim xeTmp As XmlElement

        ' Nothing has been recorded in TOBISActions, so there is nothing to adjust.
        If m_xeFixInTOBIS Is Nothing Then
            Exit Sub
        End If

        'find fix by XMLID (not GUID!) in action
        xeFix = CType(m_xeFixInTOBIS.SelectSingleNode("Object[@XMLID='" & GetXmlIdValue(xeInpHO) & "' and not(IDBlock/@Fix='1')]"), XmlElement)

        ' The entry is looked up by XMLID and only when none of its IDBlocks has Fix="1", so an
        ' entry already handled is skipped.
        If Not xeFix Is Nothing Then

            'test whether already alias
            If xeFix.HasAttribute("GUIDAlias") Then
                ' should not happen
                LogHObject(ILogWriter.MessageType.DebugMessage, MessageId.Debug, "FixTOBISActions: Already GUID alias!", xeInpHO)
                Exit Sub
            End If

            sGUIDInp = xeFix.GetAttribute("GUID")
            sGUIDHdoc = Misc.GetGuidValue(xeHDocHO, InputClassInfos)
            ' A differing, non-empty database GUID replaces the entry's GUID, and the input GUID
            ' is kept as GUIDAlias; input "a" and database "B" give GUID="B" and GUIDAlias="a".
            If String.Compare(sGUIDInp, sGUIDHdoc, True, CultureInfo.CurrentCulture) <> 0 AndAlso sGUIDHdoc <> "" Then
                xeFix.SetAttribute("GUID", sGUIDHdoc)
                If sGUIDInp <> "" Then
                    xeFix.SetAttribute("GUIDAlias", sGUIDInp)
                End If
            End If
            ' With both GUIDs present, every IDBlock is marked Fix="1", which hides the entry from
            ' later lookups.
            If sGUIDInp <> "" And sGUIDHdoc <> "" Then
                'turn off ID block output
                For Each xeTmp In xeFix.SelectNodes("IDBlock")
                    xeTmp.SetAttribute("Fix", "1")
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Logs with the object's details through Misc.LogHobject, using the input class infos and XML
    ''' id name.
    ''' </summary>
    Private Sub LogHObject(mt As ILogWriter.MessageType, mi As MessageId, sMsg As String, xeHObj As XmlElement)
        Misc.LogHobject(Logger, NodeName, XmlIdName, mt, mi.ToString, sMsg, xeHObj, InputClassInfos)
    End Sub
#End Region


#Region " IDisposable Support "
    ''' <summary>
    ''' Lets Dispose release the connection only once.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposing flag is not consulted; the connection is released on the first call either
        ' way.
        If Not Me.disposedValue Then
            UnInitDB()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Disposal already released the connection, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "events"
#End Region 'events

#Region "event execution"
#End Region 'event execution

#Region "Normal methods"
    ''' <summary>
    ''' Searches the preloaded siblings for the GUID in memory instead of querying the database;
    ''' returns a new list that can hold none, one or several objects, handled like a database
    ''' result.
    ''' </summary>
    Private Shared Function FindInAlreadyLoaded(htHDocChildren As Hashtable, sGUID As String, sGUIDFieldName As String) As ArrayList
        Dim alFound As New ArrayList
        Dim hoTmp As HObject
        Dim sForCompare As String
        Dim objForCompare As Object

        ' Linear scan over every sibling in the table.
        For Each hoTmp In htHDocChildren.Values
            objForCompare = hoTmp.GetDBObject().GetAttribCurrVal(sGUIDFieldName)
            sForCompare = objForCompare.ToString 'must be like this to avoid conslash when Null - will raise exception
            ' VB string equality between the stored value's ToString and sGUID.
            If sForCompare = sGUID Then
                alFound.Add(hoTmp)
            End If
        Next

        Return alFound
    End Function

#End Region 'Normal methods

End Class
