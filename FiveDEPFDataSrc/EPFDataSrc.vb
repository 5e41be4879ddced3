' Serves object forms and object data by forwarding reads and writes to a SOAP web service, using
' settings from an XML config file kept in a folder relative to the assembly. Each public entry
' point turns its key or keys into a collection and hands off to GetObjProps or SetObjProps. Both
' reload the config into the three class-level tables, log in, build a command payload from the
' object's hierarchy and key fields, run the command, and log out in a Finally block. Read results
' are reshaped by an XSLT file and copied into the caller's MSXML document, while write results
' are only checked for a zero status code. The ID and GUID helpers read the tables, so they depend
' on the config having been loaded earlier in the same call.
Imports AddInDCM
Imports HDocBase
Imports VB6Comp
Imports VBA
Imports TSLDBTreeDef
Imports DalriLio
Imports MSXML2

''' <summary>
''' An instance keeps only the lookup tables, and every read or write rebuilds them from the config
''' file, so config changes take effect on the next call.
''' </summary>
Public Class EPFDataSrc
    Implements AddInDCM.IEPFDataSrc
    ''' <summary>
    ''' Maps an upper-cased class name to a regular expression whose first match becomes the ID sent
    ''' to the service; read by GetObjectID.
    ''' </summary>
    Public RegExpForIDs As Hashtable
    ''' <summary>
    ''' Maps an upper-cased class name to another attribute whose value replaces the key before the
    ''' expression is applied.
    ''' </summary>
    Public FieldsForID As Hashtable
    ''' <summary>
    ''' Maps an upper-cased class name to the attribute holding the object's GUID; read by
    ''' GetGUIDValue.
    ''' </summary>
    Public GUIDFields As Hashtable

    ' choose the right form template (different forms for different object classes)
    Public Function GetObjFormTemplate(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal KeyVal As Object) As String Implements AddInDCM.IEPFDataSrc.GetObjFormTemplate
        Dim domConfig As New System.Xml.XmlDocument
        Dim ObjFormTemp, ConfigDirectory, TemplateFilename As String

        ' The database prefix is stripped first, so with prefix "TX" the class "txRum" looks for
        ' "RUM_5d_template.html".
        ObjCls = StripPrefix(HDBase, ObjCls)
        ConfigDirectory = getConfigDirectory()
        domConfig.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrcConfig.xml"))
        ' Only the exact value "1" selects the generic form; a missing attribute or any other
        ' value keeps the class-specific file name.
        If Not domConfig.DocumentElement.Attributes("UseGenericForm") Is Nothing AndAlso _
            String.Compare(domConfig.DocumentElement.Attributes("UseGenericForm").Value, "1") = 0 Then
            TemplateFilename = "Generic_5d_template.html"
        Else
            TemplateFilename = UCase(ObjCls) & "_5d_template.html"
        End If
        ObjFormTemp = System.IO.Path.Combine(ConfigDirectory, TemplateFilename)
        ' If the class template is absent, the same path with the generic file name is returned;
        ' when the generic name was already chosen, the replace finds nothing and the path stays
        ' as it was.
        If Not System.IO.File.Exists(ObjFormTemp) Then
            ObjFormTemp = Replace(ObjFormTemp, UCase(ObjCls) & "_5d_template.html", "Generic_5d_template.html")
        End If
        Return ObjFormTemp

    End Function

    Public Function GetObjProperties(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal KeyVal As Object, ByVal xmlDoc As MSXML2.IXMLDOMDocument2) As MSXML2.IXMLDOMElement Implements AddInDCM.IEPFDataSrc.GetObjProperties
        Dim kvcT As New VB6Coll

        ' A single key is wrapped in a one-item collection so that single and multiple reads share
        ' GetObjProps.
        kvcT.AddStrKeyNo(KeyVal.ToString)
        Return GetObjProps(HDBase, ObjCls, kvcT.GetColl, xmlDoc)
    End Function

    Public Function GetMultiObjProperties(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal cKeyVals As VBA.Collection, ByVal xmlDoc As MSXML2.IXMLDOMDocument2) As MSXML2.IXMLDOMElement Implements AddInDCM.IEPFDataSrc.GetMultiObjProperties
        Return GetObjProps(HDBase, ObjCls, cKeyVals, xmlDoc)
    End Function

    ''' <summary>
    ''' If the service cannot be reached or the login fails, the error comes back as an
    ''' &lt;error&gt; element in xmlDoc rather than as an exception, but a missing key or too many
    ''' keys throw once the session has been logged out.
    ''' </summary>
    Private Function GetObjProps(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal cKeyVals As VBA.Collection, ByVal xmlDoc As MSXML2.IXMLDOMDocument2) As MSXML2.IXMLDOMElement
        Dim domLogin As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim domLAC As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim SessionID, IDForWS, WSCommand, objRelelationID, ParentID, ParentClass, GrandParentID, GrandParentClass, HierarchyName As String
        Dim objID As Object
        Dim domResult As New System.Xml.XmlDocument
        Dim ConfigDirectory, ServerURL, LACSystem, Param, ObjectData As String
        Dim navResult As System.Xml.XPath.XPathDocument
        Dim nrResult As System.Xml.XmlNodeReader
        Dim objLAC As _5dlac.LacSoapConnector
        Dim nodeConfig As System.Xml.XmlNode
        Dim xslTransform As New System.Xml.Xsl.XslTransform
        Dim dnConfig As New System.Xml.XmlDocument
        Dim hsWSCommands As New Hashtable

        ObjCls = StripPrefix(HDBase, ObjCls)
        ConfigDirectory = getConfigDirectory()

        dnConfig.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrcConfig.xml"))
        ' Hierarchy names the tree used to find parents, and ServerURL is the service endpoint;
        ' both attributes must be present on the root element.
        HierarchyName = dnConfig.DocumentElement.Attributes("Hierarchy").Value
        ServerURL = dnConfig.DocumentElement.Attributes("ServerURL").Value
        RegExpForIDs = New Hashtable
        FieldsForID = New Hashtable
        GUIDFields = New Hashtable
        ' Each CONFIG_ITEM must carry ObjCls and WSCommand. Classes are keyed upper-cased, so
        ' listing a class twice, even as "Rum" and "RUM", makes Hashtable.Add throw.
        For Each nodeConfig In dnConfig.SelectNodes("//CONFIG_ITEM")
            If Not nodeConfig.Attributes("RegExpForID") Is Nothing Then
                RegExpForIDs.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("RegExpForID").Value)
            End If
            If Not nodeConfig.Attributes("FieldForID") Is Nothing Then
                FieldsForID.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("FieldForID").Value)
            End If
            If Not nodeConfig.Attributes("GUIDField") Is Nothing Then
                GUIDFields.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("GUIDField").Value)
            End If
            hsWSCommands.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("WSCommand").Value)
        Next
        objLAC = New _5dlac.LacSoapConnector
        objLAC.Url = ServerURL
        Try
            ' Any exception from the login call or from parsing its reply is reported as the
            ' service not responding.
            domLogin.LoadXml(objLAC.LACLogin("", dnConfig.DocumentElement.Attributes("UserID").Value, dnConfig.DocumentElement.Attributes("Password").Value))
        Catch ex As Exception
            xmlDoc.loadXML("<error>" & String.Format(My.Resources.FiveDEPFDataSrc.WS_DOES_NOT_RESPOND, ServerURL) & "</error>")
            Return xmlDoc.documentElement
        End Try

        ' A result of "1" marks a failed login, and its message text becomes the content of the
        ' returned error element.
        If domLogin.SelectSingleNode("//VALUE[@type='result']").InnerText = "1" Then
            xmlDoc.loadXML("<error/>")
            xmlDoc.documentElement.text = domLogin.SelectSingleNode("//VALUE[@type='message']").InnerText
            Return xmlDoc.documentElement
        End If

        SessionID = domLogin.SelectSingleNode("//VALUE[@type='sessionid']").InnerText
        ' From here on the session is open, so the Finally below logs out whether the command
        ' succeeds or an exception is thrown.
        Try
        If cKeyVals.Count = 0 Then
            Throw New System.ApplicationException(My.Resources.FiveDEPFDataSrc.NO_OBJECT_SPECIFIED)
        End If
        objID = cKeyVals.Item(1)
        ' A class without a CONFIG_ITEM yields no command and ends in Case Else.
        WSCommand = hsWSCommands.Item(UCase(ObjCls))
        ' Only GETSPACESEDITINFO accepts several keys; every other command works on the first key
        ' alone and rejects a larger selection.
        If UCase(WSCommand) <> "GETSPACESEDITINFO" And cKeyVals.Count > 1 Then
            Throw New System.ApplicationException(My.Resources.FiveDEPFDataSrc.SINGLE_OBJECT_RETRIEVED)
        End If


        Select Case UCase(WSCommand)
            ' These commands send the object's own converted ID as the whole payload.
            Case "BYGGNAD-INFO", "FORVOBJ-INFO"
                objRelelationID = GetObjectID(HDBase, objID.ToString, ObjCls)
                IDForWS = objRelelationID
                LACSystem = "NaviAPI" ''Should be FICantRoot in this case, but does not work
                Param = "0"

            Case "PLAN-INFO"
                objRelelationID = GetObjectID(HDBase, objID.ToString, ObjCls)
                ' The payload is "parentID|objectID", with each part converted by GetObjectID
                ' using its own class; for example, parent "12" and object "3" give "12|3".
                IDForWS = String.Format("{0}|{1}", GetObjectID(HDBase, GetParentID(HDBase, ObjCls, objID.ToString, HierarchyName), GetParentClass(HDBase, ObjCls, objID.ToString, HierarchyName)), objRelelationID)
                LACSystem = "NaviAPI" ''Should be FICantRoot in this case, but does not work
                Param = "0"

            Case "RUM-INFO"
                ' This payload walks two levels up the tree. The parent and grandparent classes
                ' come from the hierarchy, so each level's ID is converted with that class's own
                ' rules, giving for example "1|12|3".
                objRelelationID = GetObjectID(HDBase, objID.ToString, ObjCls)
                ParentID = GetParentID(HDBase, ObjCls, objID.ToString, HierarchyName)
                ParentClass = GetParentClass(HDBase, ObjCls, objID.ToString, HierarchyName)
                GrandParentID = GetParentID(HDBase, ParentClass, ParentID, HierarchyName)
                GrandParentClass = GetParentClass(HDBase, ParentClass, ParentID, HierarchyName)
                IDForWS = GetObjectID(HDBase, GrandParentID, GrandParentClass) & "|" & GetObjectID(HDBase, ParentID, ParentClass) & "|" & objRelelationID
                LACSystem = "NaviAPI" ''Don't replace with FICantRoot, for rooms doesn't work
                Param = "0"
            Case "GETSPACESEDITINFO"
                IDForWS = ""
                ' objID is reused as the loop variable, and each key adds one element, so two keys
                ' give
                ' <GetSpacesEditInfo><fi2Space_GUID>g1</fi2Space_GUID><fi2Space_GUID>g2</fi2Space_GUID></GetSpacesEditInfo>.
                For Each objID In cKeyVals
                    IDForWS = IDForWS & String.Format("<fi2Space_GUID>{0}</fi2Space_GUID>", GetGUIDValue(HDBase, objID.ToString, ObjCls))
                Next
                IDForWS = String.Format("<GetSpacesEditInfo>{0}</GetSpacesEditInfo>", IDForWS)
                LACSystem = "FI2"
                Param = "Test"
            Case Else
                ' A command not listed here is still sent under its configured name, with an empty
                ' payload.
                IDForWS = ""
                LACSystem = "NaviAPI"
                Param = "0"
        End Select
        domLAC.LoadXml(objLAC.LACExecCommand(SessionID, LACSystem, Param, WSCommand, IDForWS))
        Finally
        objLAC.LACLogout(SessionID)
        End Try
        ' The response was loaded into domLAC before logout, so it can still be read here after
        ' the session has closed.
        nrResult = New System.Xml.XmlNodeReader(domLAC)
        navResult = New System.Xml.XPath.XPathDocument(nrResult)
        If UCase(WSCommand) = "GETSPACESEDITINFO" Then
            ' This service returns its result as XML text inside the DATA node, so that text is
            ' parsed a second time and transformed with a separate stylesheet.
            ObjectData = navResult.CreateNavigator.SelectSingleNode("//DATA").Value
            Dim domObjectData As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
            domObjectData.LoadXml(ObjectData)
            nrResult = New System.Xml.XmlNodeReader(domObjectData)
            navResult = New System.Xml.XPath.XPathDocument(nrResult)
            xslTransform.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrc-2.xsl"))
        Else
            xslTransform.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrc.xsl"))
        End If
        ' The XSLT output is built in a System.Xml document and copied into the caller's MSXML
        ' document through its markup, because the two DOM libraries cannot share nodes.
        domResult.Load(xslTransform.Transform(navResult, Nothing, New System.Xml.XmlUrlResolver()))
        xmlDoc.loadXML(domResult.OuterXml)
        ' The prefix-free class name and its display name are put on the root element alongside
        ' the transformed data.
        xmlDoc.documentElement.setAttribute("ObjectClass", ObjCls)
        xmlDoc.documentElement.setAttribute("ClassDisplayName", GetDisplayName(HDBase, ObjCls))
        Return xmlDoc.documentElement

    End Function

    Public Sub SetObjProperties(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal KeyVal As Object, ByVal xmlDoc As MSXML2.IXMLDOMDocument2) Implements AddInDCM.IEPFDataSrc.SetObjProperties
        Dim kvcT As New VB6Coll

        ' from keyvalcoll(key) to collection(keyval)
        kvcT.AddStrKeyNo(KeyVal)
        ' A single write is wrapped the same way as a read, so SetObjProps serves both entry
        ' points.
        SetObjProps(HDBase, ObjCls, kvcT.GetColl, xmlDoc)
    End Sub

    Public Sub SetMultiObjProperties(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal cKeyVals As VBA.Collection, ByVal xmlDoc As MSXML2.IXMLDOMDocument2) Implements AddInDCM.IEPFDataSrc.SetMultiObjProperties
        SetObjProps(HDBase, ObjCls, cKeyVals, xmlDoc)
    End Sub

    ''' <summary>
    ''' This is the write counterpart of GetObjProps, with the same config, login and logout steps,
    ''' but every failure is thrown and the reply is checked only for its status code.
    ''' </summary>
    Private Sub SetObjProps(ByVal HDBase As HDocBase.Base, ByVal ObjCls As String, ByVal cKeyVals As VBA.Collection, ByVal xmlDoc As MSXML2.IXMLDOMDocument2)
        Dim domLogin As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim domLAC As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim SessionID, IDForWS, WSCommand, objRelelationID, ParentID As String
        Dim ParentClass, GrandParentID, GrandParentClass, HierarchyName As String
        Dim objID As Object
        Dim ConfigDirectory, ServerURL As String
        ' These start empty so that the Case Else branch, which does not set them, still passes
        ' defined strings to the service.
        Dim LACSystem As String = ""
        Dim Param As String = ""
        Dim navResult As System.Xml.XPath.XPathDocument
        Dim nrResult As System.Xml.XmlNodeReader
        Dim objLAC As _5dlac.LacSoapConnector
        Dim nodeConfig As System.Xml.XmlNode
        Dim xslTransform As New System.Xml.Xsl.XslTransform
        Dim domPreserve As New System.Xml.XmlDocument
        Dim domXSLTResult As New System.Xml.XmlDocument
        Dim dnConfig As New System.Xml.XmlDocument
        Dim hsWSCommands As New Hashtable
        Dim TempDoc As MSXML2.DOMDocument30
        Dim ObjectsNode, TempNode As MSXML2.IXMLDOMElement

        ObjCls = StripPrefix(HDBase, ObjCls)
        ConfigDirectory = getConfigDirectory()
        dnConfig.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrcConfig.xml"))
        HierarchyName = dnConfig.DocumentElement.Attributes("Hierarchy").Value
        ServerURL = dnConfig.DocumentElement.Attributes("ServerURL").Value

        RegExpForIDs = New Hashtable
        FieldsForID = New Hashtable
        GUIDFields = New Hashtable
        For Each nodeConfig In dnConfig.SelectNodes("//CONFIG_ITEM")
            If Not nodeConfig.Attributes("RegExpForID") Is Nothing Then
                RegExpForIDs.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("RegExpForID").Value)
            End If
            If Not nodeConfig.Attributes("FieldForID") Is Nothing Then
                FieldsForID.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("FieldForID").Value)
            End If
            If Not nodeConfig.Attributes("GUIDField") Is Nothing Then
                GUIDFields.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("GUIDField").Value)
            End If
            hsWSCommands.Add(UCase(nodeConfig.Attributes("ObjCls").Value), nodeConfig.Attributes("WSCommand").Value)
        Next
        objLAC = New _5dlac.LacSoapConnector
        objLAC.Url = ServerURL

        Try
            domLogin.LoadXml(objLAC.LACLogin("", dnConfig.DocumentElement.Attributes("UserID").Value, dnConfig.DocumentElement.Attributes("Password").Value))
        Catch ex As Exception
            ' Unlike the read path, a login or connection failure is thrown here instead of being
            ' written into xmlDoc.
            Throw New System.Exception(String.Format(My.Resources.FiveDEPFDataSrc.WS_DOES_NOT_RESPOND, ServerURL))
        End Try

        If domLogin.SelectSingleNode("//VALUE[@type='result']").InnerText = "1" Then
            Throw New System.Exception(domLogin.SelectSingleNode("//VALUE[@type='message']").InnerText)
        End If

        SessionID = domLogin.SelectSingleNode("//VALUE[@type='sessionid']").InnerText
        Try

        If cKeyVals.Count = 0 Then
            Throw New System.ApplicationException(My.Resources.FiveDEPFDataSrc.NO_OBJECT_SPECIFIED)
        End If

        objID = cKeyVals.Item(1)
        ' The configured read command selects the write operation; classes read with BYGGNAD-INFO,
        ' FORVOBJ-INFO or PLAN-INFO refuse updates.
        Select Case UCase(hsWSCommands.Item(UCase(ObjCls)))
            Case "BYGGNAD-INFO", "FORVOBJ-INFO"
                Throw New System.Exception(My.Resources.FiveDEPFDataSrc.UPDATE_NOT_SUPPORTED)

            Case "PLAN-INFO"
                Throw New System.Exception(My.Resources.FiveDEPFDataSrc.UPDATE_NOT_SUPPORTED)

            Case "RUM-INFO" 'SITES
                ' Here only RUM-INFO limits the selection to one key; the GETSPACESEDITINFO branch
                ' accepts many.
                If cKeyVals.Count > 1 Then
                    Throw New System.ApplicationException(My.Resources.FiveDEPFDataSrc.SINGLE_OBJECT_RETRIEVED)
                End If
                objRelelationID = GetObjectID(HDBase, objID.ToString, ObjCls)
                ParentID = GetParentID(HDBase, ObjCls, objID.ToString, HierarchyName)
                ParentClass = GetParentClass(HDBase, ObjCls, objID.ToString, HierarchyName)
                GrandParentID = GetParentID(HDBase, ParentClass, ParentID, HierarchyName)
                GrandParentClass = GetParentClass(HDBase, ParentClass, ParentID, HierarchyName)
                Dim popularName1, popularName2 As String
                ' The edited document must contain attribs named tslepf_hd_POPNAMN1 and
                ' tslepf_hd_POPNAMN2. Their text is appended after the three IDs, giving for
                ' example "1|12|3|nameA|nameB".
                popularName1 = xmlDoc.selectSingleNode(String.Format("/object/attrib[@name='tslepf_hd_{0}']", "POPNAMN1")).text
                popularName2 = xmlDoc.selectSingleNode(String.Format("/object/attrib[@name='tslepf_hd_{0}']", "POPNAMN2")).text
                IDForWS = String.Format("{0}|{1}|{2}|{3}|{4}", GetObjectID(HDBase, GrandParentID, GrandParentClass), GetObjectID(HDBase, ParentID, ParentClass), objRelelationID, popularName1, popularName2)
                WSCommand = "update-rum"
                LACSystem = "NaviAPI"
                Param = "0"
            Case "GETSPACESEDITINFO"
                ' Builds an <objects> document holding one copy of the edited object per selected
                ' key, each tagged with that object's GUID, so one set of edits is sent for every
                ' selected object.
                TempDoc = New MSXML2.DOMDocument30Class()
                xslTransform.Load(System.IO.Path.Combine(ConfigDirectory, "FiveDEPFDataSrc-back.xsl"))
                ' create the initial part for the object update document
                ObjectsNode = CType(TempDoc.appendChild(TempDoc.createElement("objects")), MSXML2.IXMLDOMElement)
                For Each objID In cKeyVals
                    ' cloneNode(True) copies the whole edited object with all its attribs, and the
                    ' guid attrib is added only to the copy, not to the caller's document.
                    TempNode = CType(ObjectsNode.appendChild(xmlDoc.documentElement.cloneNode(True)), MSXML2.IXMLDOMElement)
                    Dim tempAttrib As MSXML2.IXMLDOMElement
                    tempAttrib = CType(TempNode.appendChild(TempDoc.createElement("attrib")), MSXML2.IXMLDOMElement)
                    tempAttrib.setAttribute("name", "tslepf_hd_guid")
                    tempAttrib.text = GetGUIDValue(HDBase, objID.ToString, ObjCls)
                Next
                ' The MSXML markup is reparsed into System.Xml so XslTransform can run on it, and
                ' the transformed markup becomes the payload.
                domPreserve.LoadXml(TempDoc.xml)
                domXSLTResult.Load(xslTransform.Transform(domPreserve, Nothing, New System.Xml.XmlUrlResolver))

                IDForWS = domXSLTResult.OuterXml
                WSCommand = "SpaceEditInfo"
                LACSystem = "FI2"
                Param = "Test"

            Case Else
                IDForWS = ""
                ' With no matching command, an empty command is sent with an empty system and
                ' parameter, and the status check below decides the outcome.
                WSCommand = ""
        End Select
        domLAC.LoadXml(objLAC.LACExecCommand(SessionID, LACSystem, Param, WSCommand, IDForWS))
        Finally
        objLAC.LACLogout(SessionID)
        End Try
        nrResult = New System.Xml.XmlNodeReader(domLAC)
        navResult = New System.Xml.XPath.XPathDocument(nrResult)
        Dim ResultState As String
        ResultState = navResult.CreateNavigator.SelectSingleNode("/LACRESPONSE/STATUS/CODE").Value

        ' Any status code other than "0" becomes an exception carrying the service's description
        ' text.
        If ResultState <> "0" Then
            Throw New Exception(String.Format(My.Resources.FiveDEPFDataSrc.ERROR_RETURNED_WS, navResult.CreateNavigator.SelectSingleNode("/LACRESPONSE/STATUS/DESCRIPTION").Value))
        End If
    End Sub

    ''' <summary>
    ''' Finds the object in the named hierarchy, steps to its parent and returns the first value of
    ''' the parent's key row, which fits GetDBObject building a key from a single value.
    ''' </summary>
    Private Function GetParentID(ByVal HDBase As HDocBase.Base, ByVal ChildClass As String, ByVal ChildObjectID As String, ByVal HierarchyName As String) As String
        Dim HChildObj, HParentObj As DalriLio.HObject
        Dim ParentDBObj As DalriLio.DBObject
        Dim VbColl As VBA.Collection

        HChildObj = GetHObject(HDBase, ChildClass, ChildObjectID, HierarchyName)
        HParentObj = HChildObj.GetParent
        ParentDBObj = HParentObj.GetDBObject
        VbColl = ParentDBObj.GetKeyVal(, True).GetRow
        Return CStr(VbColl.Item(1))
    End Function

    ''' <summary>
    ''' Repeats the tree lookup of GetParentID and returns the parent's class name, which callers
    ''' pass back into GetParentID to climb another level.
    ''' </summary>
    Private Function GetParentClass(ByVal HDBase As HDocBase.Base, ByVal ChildClass As String, ByVal ChildObjectID As String, ByVal HierarchyName As String) As String
        Dim HChildObj, HParentObj As DalriLio.HObject
        HChildObj = GetHObject(HDBase, ChildClass, ChildObjectID, HierarchyName)
        HParentObj = HChildObj.GetParent
        Return HParentObj.GetClass.GetName
    End Function

    ''' <summary>
    ''' Resolves the database object first, then finds its node in the named tree; both parent
    ''' helpers start here.
    ''' </summary>
    Private Function GetHObject(ByVal HDBase As HDocBase.Base, ByVal ObjClass As String, ByVal ObjectID As String, ByVal HierarchyName As String) As DalriLio.HObject
        Dim DBTree As DalriLio.DBTree
        Dim DBObj As DalriLio.DBObject
        Dim DBRunTime As DalriLio.DBTreeRun

        DBRunTime = HDBase.GetDBTreeRun
        DBTree = DBRunTime.GetDBTree(HierarchyName)
        DBObj = GetDBObject(DBRunTime, ObjClass, ObjectID)
        Return DBTree.FindObject(DBObj)
    End Function

    ''' <summary>
    ''' Builds a key value with ObjectID as its only part, at position 1, from the class's key
    ''' definition, then fetches the existing object through the run-time cache.
    ''' </summary>
    Private Function GetDBObject(ByVal DBTreeRun As DalriLio.DBTreeRun, ByVal ObjClass As String, ByVal ObjectID As String) As DalriLio.DBObject
        Dim ObjTypes As TSLDBTreeDef.ObjTypes
        Dim ObjT As TSLDBTreeDef.ObjType
        Dim KeyD As TSLDBTreeDef.KeyDef
        Dim KeyV As DalriLio.KeyValue
        Dim VbColl As VB6Comp.VB6Coll

        KeyV = New DalriLio.KeyValue
        VbColl = New VB6Comp.VB6Coll

        ObjTypes = DBTreeRun.GetDBTreeDef.GetObjTypes
        ObjT = ObjTypes.Item(ObjClass)
        KeyD = ObjT.GetKeyDef
        VbColl.AddStrKeyInt(ObjectID, 1)
        KeyV.Init(KeyD, VbColl.GetColl)

        Return DBTreeRun.GetExistingObjectWithCache(ObjT, KeyV)

    End Function

    ''' <summary>
    ''' The prefix test ignores case, so with prefix "TX" the class "txRUM" becomes "RUM"; an empty
    ''' class, an empty prefix or a class not starting with the prefix is returned as given.
    ''' </summary>
    Private Function StripPrefix(ByVal HDBase As HDocBase.Base, ByVal ObjClass As String) As String
        Dim dbPrefix As String

        dbPrefix = HDBase.GetDBA.DBPrefix
        If ObjClass <> "" And dbPrefix <> "" And StrComp(Left(ObjClass, Len(dbPrefix)), dbPrefix, vbTextCompare) = 0 Then
            ' prefix is present, strip it
            StripPrefix = Mid(ObjClass, Len(dbPrefix) + 1)
        Else
            StripPrefix = ObjClass
        End If
    End Function

    ''' <summary>
    ''' Turns a database key into the ID the service expects: it may first swap in another
    ''' attribute's value, then keeps the first regex match. A class missing from either table reads
    ''' as an empty string, so that step is skipped.
    ''' </summary>
    Private Function GetObjectID(ByVal HDBase As HDocBase.Base, ByVal ObjID As String, ByVal ObjCls As String) As String
        Dim RegExpForID, FieldForID As String
        Dim match As System.Text.RegularExpressions.Match
        Dim regex As System.Text.RegularExpressions.Regex

        RegExpForID = RegExpForIDs.Item(UCase(ObjCls))
        FieldForID = FieldsForID.Item(UCase(ObjCls))
        If FieldForID <> "" Then
            ObjID = GetIDFromOtherField(HDBase, FieldForID, ObjID, ObjCls)
        End If
        If RegExpForID = "" Then
            Return ObjID
        Else
            regex = New System.Text.RegularExpressions.Regex(RegExpForID)
            ' When the expression does not match, Match.Value is an empty string; for example
            ' "\d+" applied to "AB123-4" gives "123".
            match = regex.Match(ObjID)
            Return match.Value
        End If
    End Function

    ''' <summary>
    ''' Reads one attribute's current value from the object found by class and key; used for both
    ''' alternative IDs and GUIDs.
    ''' </summary>
    Private Function GetIDFromOtherField(ByVal HDBase As HDocBase.Base, ByVal FieldForID As String, ByVal ObjID As String, ByVal ObjCls As String) As String
        Dim DBRunTime As DalriLio.DBTreeRun
        Dim DBObj As DalriLio.DBObject

        DBRunTime = HDBase.GetDBTreeRun
        DBObj = GetDBObject(DBRunTime, ObjCls, ObjID)
        ' The form's attribute definitions are added and missing values loaded before the read, so
        ' the requested field has a current value to return.
        DBObj.AddAttribDefsFromFormDef()
        DBObj.LoadMissingValues()
        Return DBObj.GetAttribCurrVal(FieldForID)
    End Function

    ''' <summary>
    ''' The display name comes from the object type in the tree definition, looked up by the
    ''' prefix-free class name.
    ''' </summary>
    Private Function GetDisplayName(ByVal HDBase As HDocBase.Base, ByVal ObjClass As String) As String
        Dim DBRunTime As DalriLio.DBTreeRun
        Dim ObjT As TSLDBTreeDef.ObjType
        Dim ObjTypes As TSLDBTreeDef.ObjTypes

        DBRunTime = HDBase.GetDBTreeRun
        ObjTypes = DBRunTime.GetDBTreeDef.GetObjTypes
        ObjT = ObjTypes.Item(ObjClass)
        Return ObjT.GetDispName
    End Function

    ''' <summary>
    ''' Looks up the class's GUIDField entry from the config and reads that attribute the same way
    ''' as an alternative ID field.
    ''' </summary>
    Private Function GetGUIDValue(ByVal HDBase As HDocBase.Base, ByVal ObjID As String, ByVal ObjCls As String) As String
        Dim FieldForGUID As String

        FieldForGUID = GUIDFields.Item(UCase(ObjCls))
        Return GetIDFromOtherField(HDBase, FieldForGUID, ObjID, ObjCls)
    End Function

    Private Function getConfigDirectory() As String
        Dim assemblyParentDir As String

        ' For an assembly in <root>\bin, the result is <root>\TXHIT\EPF\FiveDEPFDataSrc; the
        ' config, templates and stylesheets are all read from there.
        assemblyParentDir = System.IO.Directory.GetParent(System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)).FullName
        ' When the EPFDataSrc component is installed thru the TLSClientSetup,
        ' the file FiveDEPFDataSrcConfig.xml is always in the TXHIT folder, so always
        ' search in the folder one level up.
        Return System.IO.Path.Combine(assemblyParentDir, "TXHIT\EPF\FiveDEPFDataSrc")
    End Function
End Class
