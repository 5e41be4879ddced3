Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Globalization
Imports DalriLio
Imports TSLDBTreeDef

Namespace Base
''' <summary>
''' Summary of Class.
''' </summary>
Public Module Misc

#Region "Constants"
    Public Const NamespaceTobis As String = "http://vendor.example/TOBIS"
    Public Const NamespaceFI2Fields As String = "http://www.fi2002.se/fi2fields"
    Public Const NamespaceFI2Base As String = "http://www.fi2002.se/fi2base"
    Public Const NamespaceFI2ByggInfo As String = "http://www.fi2992.se/bygginfo_001"
    Public Const NamespaceXsl As String = "http://www.w3.org/1999/XSL/Transform"
    Public Const NamespaceFormat As String = "http://www.w3.org/1999/XSL/Format"
    Public Const NamespaceSchema As String = "http://www.w3.org/2001/XMLSchema"
    Public Const NamespaceSvg As String = "http://www.w3.org/2000/svg"
    Public Const NamespaceVdb As String = "http://vendor.example/DTD/vdb10.dtd"
    Public Const NamespaceScript As String = "http://vendor.example/namespaces/xsl-lanmelix-supp-script"
    Public Const NamespaceFI2Version122 As String = "http://www.fi2.se/schemas/1.22"

    ''' <summary>
    ''' These are Property names in the context document, where lookup ignores case.
    ''' </summary>
    Public Const ContextTobisPropertyName As String = "TobisAvailable"
    Public Const ContextUpdateObjects As String = "UpdateObjects"
    Public Const ContextTobisUserName As String = "TobisUserName"
    Public Const ContextTobisPassword As String = "TobisPassword"
    Public Const ContextHdocUserName As String = "HDocUserName"
    Public Const ContextHdocPassword As String = "HDocPassword"

#End Region

#Region "Variables"
    ''' <summary>
    ''' Created on first use and shared by ParseEngDouble, ParseEngDecimal and Decimal2StringFormat.
    ''' </summary>
    Private g_ni As NumberFormatInfo
    ''' <summary>
    ''' The first schema error ValidationEventHandler met in the running validation.
    ''' </summary>
    Private g_sValidationError As String
    ''' <summary>
    ''' translate folds a to z to upper case, and callers pass UCase(name), so names match
    ''' regardless of case: tobisusername finds TobisUserName. Letters outside a to z are not folded
    ''' on the document side.
    ''' </summary>
    Private Const sXPathClause As String = "[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ')='{0}']"
#End Region

#Region "file i/o"

    ''' <summary>
    ''' Loads xml file.
    ''' </summary>
    ''' <param name="fileName">The name of a file to load from.</param>
    ''' <returns>XmlDocument initialized with file content.</returns>
    ''' <remarks></remarks>
    Public Function SafeLoadXml(ByVal fileName As String) As XmlDocument
        Dim xmlFile As XmlDocument
        xmlFile = New XmlDocument
        xmlFile.Load(fileName)

        Return xmlFile
    End Function

    ''' <summary>
    ''' Loads xsl file.
    ''' </summary>
    ''' <param name="fileName">The name of a file to load from.</param>
    ''' <returns>XslCompiledTransform initialized with file content.</returns>
    ''' <remarks></remarks>
    Public Function SafeLoadXsl(ByVal fileName As String) As XslCompiledTransform
        Dim xslTransform As XslCompiledTransform
        xslTransform = New XslCompiledTransform
        ' fileName is resolved against the assembly's directory, whereas SafeLoadXml uses the path
        ' as given.
        xslTransform.Load(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), fileName))

        Return xslTransform
    End Function

    ''' <summary>
    ''' Reads value from specified ini file.
    ''' </summary>
    ''' <param name="iniFileName">Name of ini file.</param>
    ''' <param name="sectionName">Ini file Section to look in.</param>
    ''' <param name="keyName">Ini file Key to read from.</param>
    ''' <param name="defaultValue">Value returned in a case of error of if key is not found..</param>
    ''' <returns>Value in ini file.</returns>
    ''' <remarks></remarks>
    Public Function GetProfileString(ByVal iniFileName As String, ByVal sectionName As String, _
                                            ByVal keyName As String, ByVal defaultValue As String) As String
        Dim lAns As Integer
        Dim sAns As String

        ' An empty file name returns defaultValue without touching the file system.
        If iniFileName = "" Then
            Return defaultValue
        End If

        ' The buffer is filled with 512 spaces so RTrim can strip the unused tail afterwards. A
        ' NUL left at the end of what remains is then dropped.
        sAns = Space(512)

        lAns = NativeMethods.GetPrivateProfileString(sectionName, keyName, defaultValue, sAns, 512, iniFileName)
        sAns = RTrim(sAns)

        If Asc(Right(sAns, 1)) = 0 Then
            sAns = Left(sAns, Len(sAns) - 1)
        End If
        GetProfileString = sAns
    End Function

    ''' <summary>
    ''' Writes a string value to ini-file.
    ''' </summary>
    ''' <param name="iniFileName">A name of ini file.</param>
    ''' <param name="sectionName">A section name in ini-file.</param>
    ''' <param name="keyName">Specified key value in ini-file.</param>
    ''' <param name="value">New value to write into ini-file.</param>
    ''' <returns>Returns true if the call is successful otherwise false.</returns>
    ''' <remarks>This function uses MSVB 32 bit native winAPI to save value to ini-file.
    ''' If vb app is loaded in Windows NT +5 (2k,xp) this method will return value saved in
    ''' HKEY_LOCAL_MACHINE\Software\Microsoft\Windows NT\CurrentVersion\IniFileMappings\</remarks>
    Public Function WriteProfileString(ByVal iniFileName As String, ByVal sectionName As String, _
                                              ByVal keyName As String, ByVal value As String) As Boolean
        Return NativeMethods.WritePrivateProfileString(sectionName, keyName, value, iniFileName)
    End Function
#End Region

#Region "XML-Manipalting"

    ''' <summary>
    ''' Removes HObject from XML tree taking care of links and DBObjects.
    ''' </summary>
    ''' <param name="xmlHobject"></param>
    ''' <param name="config"></param>
    ''' <remarks>At present links are removed by searching the whole XML tree. Hence this method
    ''' should be called only after all duplicates and additions made.</remarks>
    Public Sub RemoveHobject(ByVal xmlHobject As XmlElement, ByVal config As ClassInfoCollection)
        Dim className As String
        Dim classInfo As ClassInfo

        Dim xmlChild As XmlElement

        Dim xmlTreeDoc As XmlDocument

        Dim dbObjectXpathCommon As String
        Dim xmlDBObject As XmlElement

        className = xmlHobject.GetAttribute("Class")

        'If the class is not represented in ClassInfo skip the related data
        On Error Resume Next    'In case of unrecognized class name
        ' A class missing from config makes Item fail. On Error Resume Next leaves classInfo as
        ' Nothing in that case, and then only the element itself is removed, with its whole
        ' subtree, while links and ObjectSet entries stay.
        classInfo = config.Item(className)
        On Error GoTo 0
        If Not classInfo Is Nothing Then

            ' Prepare xpath condiiton for a specific HObject
            dbObjectXpathCommon = CreateDBObjectXPathByKey(xmlHobject, config)

            'Recursively remove child HObjects
            Dim childHobjects As New ArrayList
            For Each xmlChild In xmlHobject.SelectNodes("HObject")
                childHobjects.Add(xmlChild)
            Next
            For Each xmlChild In childHobjects
                ' Children go first, so each descendant's links and DBObject entries are cleared
                ' while its keys can still be read.
                RemoveHobject(xmlChild, config)
            Next

            xmlTreeDoc = xmlHobject.OwnerDocument

            'Remove links for the given object
            For Each xmlChild In xmlTreeDoc.SelectNodes("//Links/*/Link[" & dbObjectXpathCommon & "]")
                xmlChild.ParentNode.RemoveChild(xmlChild)
            Next

            'Remove object from list of covered DBObjects
            For Each xmlDBObject In xmlTreeDoc.SelectNodes("//ObjectSet/" & dbObjectXpathCommon)
                'Remove object from the list
                xmlDBObject.ParentNode.RemoveChild(xmlDBObject)
            Next

        End If

        ' At last remove the object itself
        xmlHobject.ParentNode.RemoveChild(xmlHobject)
    End Sub

    ''' <summary>
    ''' Copies one HObject from another document into xmlParent, together with the links and
    ''' DBObject entries that match its keys, recursing into child HObjects. Returns the new
    ''' element.
    ''' </summary>
    Public Function AddHobject(ByVal xmlParent As XmlElement, ByVal xmlObject2Add As XmlElement, ByVal config As ClassInfoCollection) As XmlElement
        Dim xmlLink As XmlElement
        Dim xmlLinkHost As XmlElement
        Dim xmlHobjectChild As XmlElement
        Dim sClassName As String
        Dim classInfo As ClassInfo
        Dim dbObjectXpathCommon As String
        Dim xmlTarget2ImportFrom As XmlDocument
        Dim xmlTarget As XmlDocument
        Dim xmlDBObject As XmlElement
        Dim xmlObjSubNode As XmlElement


        sClassName = xmlObject2Add.GetAttribute("Class")
        xmlTarget2ImportFrom = xmlObject2Add.OwnerDocument
        xmlTarget = xmlParent.OwnerDocument

        'If the class is not represented in ClassInfo skip the related data
        On Error Resume Next    'In case of unrecognized class name
        ' As in RemoveHobject, an unknown class leaves classInfo as Nothing. Then no links,
        ' DBObject entries or child HObjects are copied.
        classInfo = config.Item(sClassName)
        On Error GoTo 0

        Dim xmlObjectNew As XmlElement
        'Importing just a node without children
        xmlObjectNew = CType(xmlParent.AppendChild(xmlTarget.ImportNode(xmlObject2Add, False)), XmlElement)
        'Currently we skip any sub-elements except ObjectAttr from target object
        For Each xmlObjSubNode In xmlObject2Add.SelectNodes("ObjectAttr")
            xmlObjectNew.AppendChild(xmlTarget.ImportNode(xmlObjSubNode, True))
        Next

        If Not classInfo Is Nothing Then

            ' Prepare xpath condiiton for a specific HObject
            dbObjectXpathCommon = CreateDBObjectXPathByKey(xmlObject2Add, config)


            'Copy links
            'For each collection (DBObject) of links match the DBObject and current child
            'And pick entire collection of links to the list
            For Each xmlLink In xmlTarget2ImportFrom.SelectNodes("//Links/*/Link[" & dbObjectXpathCommon & "]")
                ' The link goes under the element of the same name below Links in the target. That
                ' element must already exist, or xmlLinkHost is Nothing and AppendChild throws.
                xmlLinkHost = CType(xmlTarget.SelectSingleNode("//Links/*[name()='" & _
                                                                    xmlLink.ParentNode.Name & "']"), XmlElement)
                xmlLinkHost.AppendChild(xmlTarget.ImportNode(xmlLink, True))
            Next

            'Complete list of covered DBObjects
            For Each xmlDBObject In xmlTarget2ImportFrom.SelectNodes("//ObjectSet/" & dbObjectXpathCommon)
                'Find a right ObjectSet to add DBObject to                
                xmlLinkHost = CType(xmlTarget.SelectSingleNode("//ObjectSet[@ID='" & _
                                        CType(xmlDBObject.ParentNode, XmlElement).GetAttribute("ID") & "']"), XmlElement)
                'Add HObject to the right set
                xmlLinkHost.AppendChild(xmlTarget.ImportNode(xmlDBObject, True))
            Next

            ''Recursively Add child HObjects
            For Each xmlHobjectChild In xmlObject2Add.SelectNodes("HObject")
                ' Each child is added under the newly created element, not under xmlParent, after
                ' the parent's links and DBObject entries.
                AddHobject(xmlObjectNew, xmlHobjectChild, config)
            Next
        End If

        ' At last return newly created object
        Return xmlObjectNew
    End Function

    ''' <summary>
    ''' Constructs xpath condition to select DBObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="xmlHObj">xml element representing HObject in xml tree</param>
    ''' <param name="classInfos">.net DOM with config data. Used to identify the list of keys values to marshal.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal xmlHObj As XmlElement, ByVal classInfos As ClassInfoCollection) As String
        Return CreateDBObjectXPathByKey(xmlHObj, classInfos, True)
    End Function

    ''' <summary>
    ''' Constructs xpath condition to select DBObject or HObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="xmlHObj">xml element representing HObject in xml tree</param>
    ''' <param name="classInfos">.net DOM with config data. Used to identify the list of keys values to marshal.</param>
    ''' <param name="isDBObject">flag if DBObjectis asked for. if false then HObject</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal xmlHObj As XmlElement, _
                                                    ByVal classInfos As ClassInfoCollection, _
                                                    ByVal isDBObject As Boolean) As String
        Dim className As String
        Dim classInfo As ClassInfo
        Dim keyCollection As New Collection
        Dim entry As DictionaryEntry
        Dim sKeyName, sKeyFieldXPath, sKeyValue As String
        className = xmlHObj.GetAttribute("Class")
        classInfo = classInfos.Item(className)

        For Each entry In classInfo.IdBlockFields
            sKeyName = CType(entry.Key, String)
            sKeyFieldXPath = CType(entry.Value, String)
            ' Each IdBlockFields entry maps a key name to an XPath relative to the HObject: "."
            ' for the object itself, another path for a key held on another element. If that
            ' ObjectAttr is absent, SelectSingleNode returns Nothing and this line throws.
            sKeyValue = xmlHObj.SelectSingleNode(sKeyFieldXPath & "/ObjectAttr[@Name='" & sKeyName & "']/@Value").InnerText
            ' The Collection is keyed by key name, which the final overload relies on to look up
            ' each value.
            keyCollection.Add(sKeyValue, sKeyName)
        Next
        Return CreateDBObjectXPathByKey(className, keyCollection, classInfos, isDBObject)
    End Function


    ''' <summary>
    ''' Constructs xpath condition to select DBObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="className">Class of object to select</param>
    ''' <param name="keyCollection">Key fields and values keyed in by key names</param>
    ''' <param name="classInfos">DOM with config data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal className As String, _
                                                    ByVal keyCollection As Collection, _
                                                    ByVal classInfos As ClassInfoCollection) As String
        Dim classInfo As ClassInfo
        classInfo = classInfos.Item(className)
        Return CreateDBObjectXPathByKey(className, keyCollection, classInfo, True)
    End Function

    ''' <summary>
    ''' Constructs xpath condition to select DBObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="className">Class of object to select</param>
    ''' <param name="keyCollection">Key fields and values keyed in by key names</param>
    ''' <param name="classInfos">.net DOM with config data</param>
    ''' <param name="isDBObject">flaf if DBObject or HObject is asked for</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal className As String, _
                                                    ByVal keyCollection As Collection, _
                                                    ByVal classInfos As ClassInfoCollection, _
                                                    ByVal isDBObject As Boolean) As String
        Dim classInfo As ClassInfo
        classInfo = classInfos.Item(className)
        Return CreateDBObjectXPathByKey(className, keyCollection, classInfo, isDBObject)
    End Function


    ''' <summary>
    ''' Constructs xpath condition to select DBObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="className"></param>
    ''' <param name="keyCollection"></param>
    ''' <param name="classInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal className As String, _
                                                    ByVal keyCollection As Collection, _
                                                    ByVal classInfo As ClassInfo) As String
        Return CreateDBObjectXPathByKey(className, keyCollection, classInfo, True)
    End Function


    ''' <summary>
    ''' Constructs xpath condition to select DBObject based on key values inside xmlHObj.
    ''' </summary>
    ''' <param name="className">Class Name of object to select.</param>
    ''' <param name="keyCollection">Key fields and values keyed in by key names</param>
    ''' <param name="classInfo">classInfo object based on config data.</param>
    ''' <param name="isDBObject">flag if DBObject or HObject is asked for</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDBObjectXPathByKey(ByVal className As String, _
                                                    ByVal keyCollection As Collection, _
                                                    ByVal classInfo As ClassInfo, _
                                                    ByVal isDBObject As Boolean) As String
        Dim sKeyName, sKeyValue As String
        Dim xpathConditon As String = ""

        ' Example: class Room with keys Site=S1 and No=12 yields DBObject[@Type='Room' and
        ' ObjectAttr[@Name='Site' and @Value='S1'] and ObjectAttr[@Name='No' and @Value='12']].
        ' The terms are joined with and, so key order does not matter. IdBlockFields needs at
        ' least one entry, since an empty condition leaves nothing after the last and.
        For Each sKeyName In classInfo.IdBlockFields.Keys
            ' keyCollection must hold a value under every key name of the class, or
            ' Collection.Item throws. Extra entries are ignored.
            sKeyValue = CType(keyCollection.Item(sKeyName), String)
            If xpathConditon.Length <> 0 Then
                xpathConditon = xpathConditon & " and "
            End If
            xpathConditon = xpathConditon & "ObjectAttr[@Name='" & sKeyName & "' and @Value=" & _
                                            Quote4XmlSelect(sKeyValue) & "]"
        Next
        ' The result is a single location step, not a full path. Callers prefix it, as with
        ' //ObjectSet/, or place it inside a predicate.
        If isDBObject Then
            Return "DBObject[@Type='" & className & "' and " & xpathConditon & "]"
        Else
            Return "HObject[@Class='" & className & "' and " & xpathConditon & "]"
        End If
    End Function

    ''' <summary>
    ''' Creates a copy of XmlElement. Newly created XmlElement has its own owner doucument.
    ''' </summary>
    ''' <param name="xmlElement">XmlElement to copy.</param>
    ''' <returns>Returns XmlElement - a copy of original.</returns>
    ''' <remarks></remarks>
    Public Function CopyXml(ByVal xmlElement As XmlElement) As XmlElement
        Dim xmlTbc As XmlDocument
        Dim xmt As XmlNodeReader
        xmlTbc = New XmlDocument
        xmt = New XmlNodeReader(xmlElement)
        xmlTbc.Load(xmt)

        Return xmlTbc.DocumentElement
    End Function


    ''' <summary>
    ''' Scans through XMLObject and retrieves the list of ObjectAttr with corresponding values
    '''  that is keyFields and extraParameter name if present.
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="className"></param>
    ''' <param name="extraParameter"></param>
    ''' <param name="classInfos"></param>
    ''' <returns>
    '''     Collection of browse attribute names with their values 
    ''' </returns>
    ''' <remarks>
    '''     If ExtraParameter is specified but not set in XmlObject then new empty attribute 
    '''     is added.
    ''' </remarks>
    Public Function GetObjectAttributes(ByVal xmlHObj As XmlElement, ByVal className As String, ByVal extraParameter As String, ByVal classInfos As ClassInfoCollection) As Hashtable
        Return GetObjectAttributes(xmlHObj, className, extraParameter, classInfos, True)
    End Function


    ''' <summary>
    ''' Scans through XMLObject and retrieves the list of ObjectAttr with corresponding values
    '''  that is keyFields and extraParameter name if present.
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="className"></param>
    ''' <param name="extraParameter"></param>
    ''' <param name="classInfos"></param>
    ''' <param name="keyOnly">boolean value wether only keyvalues are desired or all attributes in xmlHObj '</param>
    ''' <returns>
    '''     Collection of browse attribute names with their values 
    ''' </returns>
    ''' <remarks>
    '''     If ExtraParameter is specified but not set in XmlObject then new empty attribute 
    '''     is added.
    ''' </remarks>
    Public Function GetObjectAttributes(ByVal xmlHObj As XmlElement, ByVal className As String, ByVal extraParameter As String, ByVal classInfos As ClassInfoCollection, ByVal keyOnly As Boolean) As Hashtable
        Dim htAttributes As New Hashtable
        Dim sAttributeName, sAttributeValue As String

        Dim xmlAttribute As XmlElement
        For Each xmlAttribute In xmlHObj.SelectNodes("ObjectAttr")
            sAttributeName = xmlAttribute.GetAttribute("Name")

            ' With keyOnly, only key fields and the attribute named by extraParameter are kept.
            ' Hashtable.Add throws if the same ObjectAttr name appears twice.
            If Not keyOnly OrElse (classInfos(className).IdBlockFields.Contains(sAttributeName) Or _
                sAttributeName = extraParameter) Then

                sAttributeValue = xmlAttribute.GetAttribute("Value")
                htAttributes.Add(sAttributeName, sAttributeValue)
            End If
        Next
        Return htAttributes
    End Function

#End Region

#Region "classInfo data involving queries"

    ''' <summary>
    ''' Summary of PrepareClassCondition.
    ''' </summary>
    ''' <param name="classInfos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrepareClassCondition(ByVal classInfos As ClassInfoCollection) As String
        Return PrepareClassCondition(classInfos, False)
    End Function

    ''' <summary>
    ''' Formes part of Xpath query where only classes with associated tobis class name are 
    ''' touched by query.
    ''' </summary>
    ''' <param name="classInfos">.net DOM with config data</param>
    ''' <param name="tobisOnly">flag if only Tobis DBO-related classes are requested</param>
    ''' <returns></returns>
    ''' <remarks>[in fact Class->tobisClass attribute mapping is written in the config document].
    ''' It's done here rather then in the loader to allow possible diff configs for stage-release</remarks>
    Public Function PrepareClassCondition(ByVal classInfos As ClassInfoCollection, _
                                                 ByVal tobisOnly As Boolean) As String
        Dim classInfo As ClassInfo
        Dim xpathCondition As String = ""
        For Each classInfo In classInfos
            ' With tobisOnly, only classes with a non-empty TobisClassName take part.
            If classInfo.TobisClassName.Length <> 0 Or Not tobisOnly Then
                If xpathCondition <> "" Then
                    xpathCondition = xpathCondition & " or "
                End If
                ' Example: "@Class='A' or @Class='B'". The empty string comes back when no class
                ' qualifies, and the caller puts the result inside a predicate.
                xpathCondition = xpathCondition & "@Class='" & classInfo.ClassName & "'"
            End If
        Next
        Return xpathCondition
    End Function


#End Region

#Region "Logging"
    ''' <summary>
    ''' Middleware to extract necessary info about Hobject and send it to the log for reporting.
    ''' </summary>
    ''' <param name="logger">An object ILogWriter used to log error and/or exception.</param>
    ''' <param name="nodeName">A type of logger: file, xml or whatever.</param>
    ''' <param name="xmlIdName">The unique identifier of HObject (ZuiD, DSNAME, ...) 
    ''' </param>
    ''' <param name="messageType">Error or information message.</param>
    ''' <param name="messageId">The Id of error specified in config file.</param>
    ''' <param name="message">Error message.</param>
    Public Sub LogHobject(ByVal logger As ILogWriter, _
                                ByVal nodeName As String, _
                                ByVal xmlIdName As String, _
                                ByVal messageType As ILogWriter.MessageType, _
                                ByVal messageId As String, _
                                ByVal message As String)
        Call LogHobject(logger, nodeName, xmlIdName, messageType, messageId, message, Nothing, Nothing)
    End Sub

    Public Sub LogHobject(ByVal logger As ILogWriter, _
                                    ByVal nodeName As String, _
                                    ByVal xmlIdName As String, _
                                    ByVal messageType As ILogWriter.MessageType, _
                                    ByVal messageId As String, _
                                    ByVal message As String, _
                                    ByVal xmlHobject As XmlElement, _
                                    ByVal classInfos As ClassInfoCollection)
        Dim className As String
        Dim htAttributes As New Hashtable

        If xmlHobject Is Nothing Then
            'Config import logger
            logger.Write(nodeName, messageType, messageId, message)
        Else
            ' An HObject passed without classInfos is refused, since its keys cannot be read.
            If classInfos Is Nothing Then
                Throw New LanmelixException("Assert: invalid call to 'LogWrite'.")
            End If
            'Transfer logger
            className = xmlHobject.GetAttribute("Class")
            'Get All key values
            htAttributes = Misc.GetObjectAttributes(xmlHobject, className, xmlIdName, classInfos)
            logger.Write(nodeName, messageType, messageId, message, className, htAttributes)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Gets the list of all keys under current xmlHObj at current level.
    ''' </summary>
    ''' <param name="xmlElement">CType(rather, xml context) to rely search within.</param>
    ''' <param name="classInfos">.net DOM with config data</param>
    ''' <returns>Hashtable of keys and unique values of the HObje cuts at current level</returns>
    ''' <remarks>
    ''' Fix in terms of unique key-values combination is made. TESTED and WORKS fine.
    ''' </remarks>
    Public Function GetAllKeys(ByVal xmlElement As XmlElement, ByVal classInfos As ClassInfoCollection) As Hashtable
        Dim result As New Hashtable
        Dim sKey, sClassName As String

        Dim xmlHObj As XmlElement

        sClassName = xmlElement.GetAttribute("Class")
        ' The search starts from the parent, so it covers every sibling HObject of the same class,
        ' including xmlElement itself.
        For Each xmlHObj In xmlElement.SelectNodes("../HObject[@Class='" & sClassName & "']")
            sKey = MarshallKey(xmlHObj, classInfos)
            ' Hashtable.Add throws on a repeated key, so two siblings with the same marshalled key
            ' end the call with an ArgumentException.
            result.Add(sKey, sKey)
        Next
        Return result
    End Function


    ''' <summary>
    ''' Gets the collection of key values from xml element.
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="classInfo"></param>
    ''' <returns></returns>
    ''' <remarks>If one of values
    ''' isn not found in xml then null value is indicated. If one of values is null
    ''' the new key is empty and is most probably incorrect (depending on specific case)
    ''' hence no key can be made out. It's up to user to handle this case.</remarks>
    Public Function GetKeyValuesCollection(ByVal xmlHObj As XmlElement, ByVal classInfo As ClassInfo) As GetKeyValuesReplyData
        Dim keyValueCollectionInXml As New Collection
        Dim entry As DictionaryEntry
        Dim keyName, keyFieldXPath, keyNewValue As String
        Dim xmlHObjKeyFieldPath As XmlElement
        Dim result As GetKeyValuesReplyData
        keyNewValue = ""

        result = New GetKeyValuesReplyData
        keyValueCollectionInXml = New Collection
        'Cycle thru key names
        For Each entry In classInfo.IdBlockFields
            keyName = CType(entry.Key, String)
            keyFieldXPath = CType(entry.Value, String)

            xmlHObjKeyFieldPath = CType(xmlHObj.SelectSingleNode(keyFieldXPath & "/ObjectAttr[@Name='" & keyName & "']"), XmlElement)
            'If element is not set or if it is an empty string (from the beginning or from prev old key name loss) 
            'Don't even try to make a lookup in a tree
            If xmlHObjKeyFieldPath Is Nothing OrElse xmlHObjKeyFieldPath.GetAttribute("Value").Length = 0 Then
                'Old key name is empty and probably incorrect
                'await for confirmation or instruction from user
                If result.ErrorFieldsArray Is Nothing Then
                    result.SetErrorFieldsArray(New ArrayList)
                End If

                result.ErrorFieldsArray.Add(keyName)
                keyNewValue = ""
            Else
                keyNewValue = xmlHObjKeyFieldPath.GetAttribute("Value")
            End If
            ' An entry is added for every key field, failed ones included, so Result always has as
            ' many entries as IdBlockFields.
            keyValueCollectionInXml.Add(keyNewValue, keyName)
        Next

        result.SetResult(keyValueCollectionInXml)

        Return result
    End Function

#Region "key mashalling"
    ''' <summary>
    ''' Gets a primary key from DBObject elasticTree object
    ''' </summary>
    ''' <param name="ho">DBObject</param>
    ''' <returns>primary key</returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Function MarshallKey(ByVal ho As _HObject) As String
        Dim keyValueCollectionOut As New Collection
        Dim out_KeyValue As _KeyValue
        Dim out_Collection As VBA.Collection
        Dim out_DBObject As _DBObject
        Dim i As Integer

        out_DBObject = ho.GetDBObject
        out_KeyValue = out_DBObject.GetKeyVal(Nothing, True)
        out_Collection = out_KeyValue.GetRow()
        ' VBA collections are 1-based, hence the loop from 1 to Count.
        For i = 1 To out_Collection.Count() 'In case of 'collection.item(0)' throws an exception
            keyValueCollectionOut.Add(out_Collection.Item(i))
        Next

        Return MarshallKey(keyValueCollectionOut)
    End Function

    ''' <summary>
    ''' Gets a primary key from keyCollection (e.g. Collection class object).
    ''' </summary>
    ''' <param name="keyCollection">Collection of key values</param>
    ''' <returns>marshalled key</returns>
    ''' <remarks>Used mainly for set key name of HObject to key from DBObject.</remarks>
    Public Function MarshallKey(ByVal keyCollection As Collection) As String
        Dim result As String
        Dim s As String
        result = String.Empty
        ' Values are joined with | in collection order, and any | inside a value is doubled. So
        ' A|B and C give A||B|C, while A and B|C give A|B||C, and the two keys stay distinct.
        For Each s In keyCollection
            ' An empty value is refused, so a key with an unset field never marshals to a string.
            If s.Length = 0 Then
                Throw New InvalidOperationException("'MarshallKey': Key contains Null value.")
            End If
            If result.Length <> 0 Then
                result = result & "|"
            End If
            result = result & Replace(s, "|", "||")
        Next
        Return result
    End Function

    ''' <summary>
    ''' Gets the primary key from xml element.
    ''' </summary>
    ''' <param name="xmlHObj">an xml element</param>
    ''' <param name="classInfo">ClassInfo object which contains config data</param>
    ''' <returns>primary key</returns>
    ''' <remarks>The empty key is not allowed.</remarks>
    Public Function MarshallKey(ByVal xmlHObj As XmlElement, ByVal classInfo As ClassInfo) As String
        ' Only Result is used and the error field list is not consulted. Any empty value in Result
        ' throws below.
        Return MarshallKey(GetKeyValuesCollection(xmlHObj, classInfo).Result)
    End Function
    ''' <summary>
    ''' Gets the primary key from xml element.
    ''' </summary>
    ''' <param name="xmlHObj">an xml element</param>
    ''' <param name="classInfos">ClassInfoCollection object which contains all classes of config data.</param>
    ''' <returns>primary key</returns>
    ''' <remarks>The empty key is not allowed.</remarks>
    Public Function MarshallKey(ByVal xmlHObj As XmlElement, ByVal classInfos As ClassInfoCollection) As String
        Return MarshallKey(xmlHObj, classInfos.Item(xmlHObj.GetAttribute("Class")))
    End Function
#End Region

#Region "System units"
    ''' <summary>
    ''' Summary of GetUnitsCode.
    ''' </summary>
    ''' <param name="unitsName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnitsCode(ByVal unitsName As String) As Long
        ' Codes run from 1 to 8. Any other name is treated as meter (7).
        Select Case unitsName.ToLower(CultureInfo.CurrentCulture)
            '/*inches feet yards miles */
            Case "inch"
                Return 1
            Case "foot"
                Return 2
            Case "yard"
                Return 3
            Case "mile"
                Return 4
                '/* milimeters centimeters meters kilometers */
            Case "mm"
                Return 5
            Case "cm"
                Return 6
            Case "meter"
                Return 7
            Case "km"
                Return 8
                'Default returns METER
                'Because this default value has been saved into tobis document as meters
            Case Else
                Return 7
        End Select
    End Function

    Public Function GetInchToUnitCoefficient(ByVal unitCode As Integer) As Double
        ' Multiplying a length in inches by this coefficient gives it in the unit: 10 inches ×
        ' 2.54 = 25.4 cm, and 36 inches × 1/36 = 1 yard. Code 1 and any unknown code give 1, which
        ' leaves the value in inches rather than meters.
        Select Case unitCode
                '/*inches feet yards miles */
            Case 2
                Return 1 / 12
            Case 3
                Return 1 / 36
            Case 4
                Return 1 / 63360
                '/* milimeters centimeters meters kilometers */
            Case 5
                Return 25.4
            Case 6
                Return 2.54
            Case 7
                Return 0.0254
            Case 8
                Return 0.0000254
            Case Else
                Return 1
        End Select
    End Function

#End Region

#Region "String/number Parsing"
    ''' <summary>
    ''' Prepares proper string for TOBIS (no regional settings allowed).
    ''' </summary>
    ''' <param name="value">string to parse as above.</param>
    ''' <returns>confirming string from standard standard 'decimal separator' period (.)</returns>
    ''' <remarks></remarks>
    Public Function ParseEngDouble(ByVal value As String) As Double
        ' Parses a string and returns a positive or negative double
        ' number using the English (US) number format, e.g. -#,##0.00
        ' and the dot as decimal separator.

        If g_ni Is Nothing Then
            ' A new NumberFormatInfo starts with invariant settings, including a comma group
            ' separator. Once created, it is shared by the three functions here, so "-1,234.5"
            ' parses as -1234.5 whatever the current culture.
            g_ni = New NumberFormatInfo
            g_ni.NumberDecimalSeparator = "."
        End If

        Return Double.Parse(value, g_ni)
    End Function

    ''' <summary>
    ''' Prepares proper string for TOBIS (no regional settings allowed).
    ''' </summary>
    ''' <param name="value">string to parse as above.</param>
    ''' <returns>confirming string from standard standard 'decimal separator' period (.)</returns>
    ''' <remarks></remarks>
    Public Function ParseEngDecimal(ByVal value As String) As Decimal
        ' Parses a string and returns a positive or negative decimal
        ' number using the English (US) number format, e.g. -#,##0.00
        ' and the dot as decimal separator.

        If g_ni Is Nothing Then
            g_ni = New NumberFormatInfo
            g_ni.NumberDecimalSeparator = "."
        End If

        ' Decimal.Parse with a format provider also accepts group separators, so "1,000.25" parses
        ' to 1000.25.
        Return Decimal.Parse(value, g_ni)
    End Function

    ''' <summary>
    ''' Prepares proper decimal string for TOBIS (no regional settings allowed).
    ''' </summary>
    ''' <param name="value">decimal value to convert</param>
    ''' <returns>value as a string with proper regional decimal separator</returns>
    ''' <remarks></remarks>
    Public Function Decimal2StringFormat(ByVal value As Decimal) As String
        ' Returns a string representing a decimal number using the
        ' English (US) positive or negative number format,  e.g.
        ' -#,##0.00 and the dot as decimal separator.

        If g_ni Is Nothing Then
            g_ni = New NumberFormatInfo
            g_ni.NumberDecimalSeparator = "."
        End If

        ' The f format gives two decimals and no group separator: 1234.567 becomes "1234.57" and
        ' -5 becomes "-5.00".
        Return String.Format(g_ni, "{0:f}", value)
    End Function

#End Region

#Region "string manipulation"
    ''' <summary>
    ''' Quotes the string related to RTF format applying proper slashes and tags.
    ''' </summary>
    ''' <param name="value">The string to be put into RTF format.</param>
    ''' <returns>The string with all special RTF chars substituted.</returns>
    ''' <remarks>The string as it stands is TESTED</remarks>
    Public Function Quote4Rtf(ByVal value As String) As String
        Dim result As String
        ' Backslashes must be doubled first. Otherwise the backslashes added before braces would
        ' be doubled again. Example: a\b{c} becomes a\\b\{c\}.
        result = value.Replace("\", "\\")
        result = result.Replace("{", "\{")
        result = result.Replace("}", "\}")
        ' Line breaks are replaced last because {\par} itself contains characters the earlier
        ' steps escape. Only CR LF pairs are converted, so a lone LF passes through unchanged.
        result = result.Replace(vbCrLf, "{\par}")
        Return result
    End Function

#End Region

#Region "common context elem access"
    ''' <summary>
    ''' Replaces value of specified property in batch execution context.
    ''' </summary>
    ''' <param name="context">DOM containing batch execution context.</param>
    ''' <param name="name">Name of property to set.</param>
    ''' <param name="value">New value of property.</param>
    ''' <remarks>If property is not found new entity is created.</remarks>
    Public Sub SetPropertyInContext(ByVal context As XmlDocument, _
                                            ByVal name As String, _
                                            ByVal value As String)
        Dim xmlProperties As XmlElement
        Dim xmlProperty As XmlElement
        xmlProperties = CType(context.SelectSingleNode("/ApplicationEnvironment/Properties"), XmlElement)
        ' The Properties element must exist, or xmlProperties is Nothing and this call throws.
        xmlProperty = CType(xmlProperties.SelectSingleNode("Property" & String.Format(CultureInfo.CurrentCulture, sXPathClause, UCase(name))), XmlElement)

        If xmlProperty Is Nothing Then
            ' A new property keeps the name casing it was first written with. Later writes change
            ' only its value.
            xmlProperty = CType(xmlProperties.AppendChild(context.CreateElement("Property")), XmlElement)
            xmlProperty.SetAttribute("name", name)
            xmlProperty.SetAttribute("value", value)
        Else
            xmlProperty.SetAttribute("value", value)
        End If
    End Sub

    ''' <summary>
    ''' Gets value of specified property (case ignorant)
    ''' </summary>
    ''' <param name="xmlContext">Extended window context.</param>
    ''' <param name="name">Name of property.</param>
    ''' <returns>Value of specified property.</returns>
    ''' <remarks>If property is not found in context the method returns empty string</remarks>
    Public Function GetPropertyInContext(ByVal xmlContext As XmlDocument, ByVal name As String) As String
        Dim xmlProperty As XmlElement
        xmlProperty = CType(xmlContext.SelectSingleNode("/ApplicationEnvironment/Properties/Property" & _
                                                        String.Format(CultureInfo.CurrentCulture, sXPathClause, UCase(name))), XmlElement)

        If xmlProperty Is Nothing Then
            ' The empty string is returned both for a missing property and for one whose value is
            ' empty.
            Return ""
        Else
            Return xmlProperty.GetAttribute("value")
        End If
    End Function

    ''' <summary>
    ''' Summary of GetCommandLineArgumentsInContext.
    ''' </summary>
    ''' <param name="xmlContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCommandLineArgumentsInContext(ByVal xmlContext As XmlDocument) As CommandLineArgumentsInContextReplyData
        Dim result As New CommandLineArgumentsInContextReplyData
        Dim xmlCmdArgCollection As XmlElement
        Dim cmdArg As XmlElement

        xmlCmdArgCollection = CType(xmlContext.SelectSingleNode("/ApplicationEnvironment/Args"), XmlElement)
        ' Without an Args element, the reply is returned with its initial values.
        If Not xmlCmdArgCollection Is Nothing Then
            result.CurrentDirectory = xmlCmdArgCollection.GetAttribute("CurDir")
            ' The count attribute must hold an integer. When it is missing, the empty string makes
            ' CType throw.
            result.Count = CType(xmlCmdArgCollection.GetAttribute("count"), Integer)
            For Each cmdArg In xmlCmdArgCollection.SelectNodes("CmdArg")
                result.Result.Add(cmdArg.GetAttribute("name"), cmdArg.GetAttribute("value"))
            Next
        End If
        Return result
    End Function

#End Region

#Region "configuration access"

    ''' <summary>
    ''' Extracts attribute's value from config file and makes a few condition checks
    ''' in case of rough misconfiguration.
    ''' </summary>
    ''' <param name="xmlConfig">Xml config to look for (at top level)</param>
    ''' <param name="elementName">Name of elemen</param>
    ''' <param name="attributeName">The name oif attribute to look for.</param>
    ''' <param name="isOptional">Whether attribute is optional in config.</param>
    ''' <returns>If attribute found return it's value.</returns>
    ''' <remarks>Return empty string of not attribute found or name is optional</remarks>
    Public Function GetAttributeInConfig(ByVal xmlConfig As XmlElement, _
                                               ByVal elementName As String, _
                                               ByVal attributeName As String, _
                                               ByVal isOptional As Boolean) As String
        Return GetAttributeInConfig(xmlConfig, elementName, attributeName, isOptional, String.Empty)
    End Function

    ''' <summary>
    ''' Extracts attribute's value from config file and makes a few condition checks
    ''' in case of rough misconfiguration.
    ''' </summary>
    ''' <param name="xmlConfig">Xml config to look for (at top level)</param>
    ''' <param name="elementName">Name of elemen to take attribute.</param>
    ''' <param name="attributeName">The name oif attribute to look for.</param>
    ''' <returns>If attribute found return it's value</returns>
    ''' <remarks></remarks>
    Public Function GetAttributeInConfig(ByVal xmlConfig As XmlElement, _
                                               ByVal elementName As String, _
                                               ByVal attributeName As String) As String
        Return GetAttributeInConfig(xmlConfig, elementName, attributeName, False, String.Empty)
    End Function

    ''' <summary>
    ''' Extracts attribute's value from config file and makes a few condition checks
    ''' in case of rough misconfiguration.
    ''' </summary>
    ''' <param name="xmlConfig">Xml config to look for (at top level).</param>
    ''' <param name="elementName">Name of elemen to take attribute from.</param>
    ''' <param name="attributeName">The name of attribute to look for.</param>
    ''' <param name="isOptional">Whether attribute is optional in config.</param>
    ''' <param name="defaultName">Default value to be apllied if name is optional and 
    ''' attribute is not found.</param>
    ''' <returns>If attribute found return it's value.</returns>
    ''' <remarks></remarks>
    Public Function GetAttributeInConfig(ByVal xmlConfig As XmlElement, _
                                                ByVal elementName As String, _
                                                ByVal attributeName As String, _
                                                ByVal isOptional As Boolean, _
                                                ByVal defaultName As String) As String
        Dim xmlProcessingInfo As XmlElement
        Dim sResult As String

        ' elementName is an XPath relative to xmlConfig, and the first match is used.
        xmlProcessingInfo = CType(xmlConfig.SelectSingleNode(elementName), XmlElement)
        If xmlProcessingInfo Is Nothing Then
            If isOptional Then
                Return defaultName
            Else
                Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, "'{0}' element is not specified in Config.", elementName))
            End If
        End If

        sResult = xmlProcessingInfo.GetAttribute(attributeName)
        ' An empty attribute counts as a missing one.
        If sResult = "" Then
            If isOptional Then
                Return defaultName
            Else
                Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, "Attribute '{0}' for element '{1}' is not specified in Config.", attributeName, elementName))
            End If
        Else
            Return sResult
        End If
    End Function

    ''' <summary>
    ''' Opens the file stated in config file (attribute on given element path).
    ''' </summary>
    ''' <param name="xmlConfig">Parent document where to look fir path and config data.</param>
    ''' <param name="elementName">Name of Element where to find attribute with a path to file.</param>
    ''' <param name="attributeWithFileName">Name of attribute with a file path.</param>
    ''' <returns>Xml Element being the root of the loaded xml file.</returns>
    ''' <remarks></remarks>
    Public Function GetXmlFromFileInConfig(ByVal xmlConfig As XmlElement, _
                                                  ByVal elementName As String, _
                                                  ByVal attributeWithFileName As String) As XmlElement
        Dim sFileName As String
        Dim xmlConfigDoc As XmlDocument

        sFileName = GetAttributeInConfig(xmlConfig, elementName, attributeWithFileName)
        ' A relative file name is resolved against the current directory of the process. A missing
        ' attribute has already thrown in GetAttributeInConfig.
        If Not System.IO.File.Exists(sFileName) Then
            Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                                                "File '{0}' declared in '{1}/@{2}' " & _
                                                "in configuration data does not exist.", _
                                                sFileName, _
                                                elementName, _
                                                attributeWithFileName))
        End If

        xmlConfigDoc = SafeLoadXml(sFileName)
        Return xmlConfigDoc.DocumentElement
    End Function

#End Region

#Region "machine/global and others"
    ''' <summary>
    ''' This function is supposed to convert MSXML2.xmlDocument to .Net XmlDocument (DOM).
    ''' </summary>
    ''' <param name="xmlDocument">Document to convert.</param>
    ''' <returns>New .net xmlDocument</returns>
    ''' <remarks>Temporary (possible) method to breach assembly boundaries inside
    ''' one natural (synchronized) thread of control.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Function ConvertMSXmlToNet(ByVal xmlDocument As MSXML2.IXMLDOMDocument2) As XmlDocument
        Dim resXmlDocument As XmlDocument
        resXmlDocument = New XmlDocument
        If xmlDocument Is Nothing Then Return Nothing
        ' The copy goes through serialized text, so the new document shares no nodes with the
        ' source, and changes to one are not seen in the other.
        resXmlDocument.LoadXml(xmlDocument.xml)
        Return resXmlDocument
    End Function

    ''' <summary>
    ''' This function is supposed to convert MSXML2.xmlDocument to .Net XmlDocument (DOM).
    ''' </summary>
    ''' <param name="xmlElement">Document to convert.</param>
    ''' <returns>New .net xmlDocument</returns>
    ''' <remarks>Temporary (possible) method to breach assembly boundaries inside
    ''' one natural (synchronized) thread of control.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Function ConvertMSXmlToNet(ByVal xmlElement As MSXML2.IXMLDOMElement) As XmlElement
        Dim resXmlDocument As XmlDocument
        resXmlDocument = New XmlDocument
        If xmlElement Is Nothing Then Return Nothing
        resXmlDocument.LoadXml(xmlElement.xml)
        Return resXmlDocument.DocumentElement
    End Function

    ''' <summary>
    ''' This function is supposed to convert System.Xml.XmlDocument to MSXML.xmlDocument
    ''' </summary>
    ''' <param name="xmlDocument">Document to convert.</param>
    ''' <returns>New msxml2 xmlDocument</returns>
    ''' <remarks>
    ''' Temporary (possible) method to breach assembly boundaries inside
    ''' one natural (synchronized) thread of control.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Function ConvertNetToMSXml(ByVal xmlDocument As XmlDocument) As MSXML2.DOMDocument
        Dim resXmlDocument As New MSXML2.DOMDocument30
        If xmlDocument Is Nothing Then Return Nothing
        ' An MSXML 3 document is built and handed back through the DOMDocument interface. As
        ' above, it shares no nodes with the input.
        resXmlDocument.loadXML(xmlDocument.OuterXml)
        Return CType(resXmlDocument, MSXML2.DOMDocument)
    End Function


    ''' <summary>
    ''' This function is supposed to convert System.Xml.XmlElement to MSXML.xmlDocument
    ''' </summary>
    ''' <param name="xmlElement">Document to convert.</param>
    ''' <returns>New msxml2 xmlDocument</returns>
    ''' <remarks>
    ''' Temporary (possible) method to breach assembly boundaries inside
    ''' one natural (synchronized) thread of control.
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Function ConvertNetToMSXml(ByVal xmlElement As XmlElement) As MSXML2.IXMLDOMElement
        Dim resXmlDocument As New MSXML2.DOMDocument30
        If xmlElement Is Nothing Then Return Nothing
        resXmlDocument.loadXML(xmlElement.OuterXml)
        Return resXmlDocument.documentElement
    End Function
#End Region

#Region "update Hobjjects"

    Public Sub ReplaceAttributeInHObj(ByVal xmlObject As XmlElement, _
                                         ByVal attributeName As String, _
                                         ByVal attributeValue As String)
        Dim xmlHObjAttr As XmlElement

        ' The ObjectAttr must exist. Otherwise SelectSingleNode returns Nothing and SetAttribute
        ' throws.
        xmlHObjAttr = CType(xmlObject.SelectSingleNode("ObjectAttr[@Name='" & attributeName & "']"), XmlElement)
        xmlHObjAttr.SetAttribute("Value", attributeValue)
    End Sub

    ''' <summary>
    ''' Replaces '.' value key fields in xmlObject with those from newValuesCollection
    ''' </summary>
    ''' <param name="xmlObject"></param>
    ''' <param name="classInfos"></param>
    ''' <param name="newValuesCollection"></param>
    ''' <remarks></remarks>
    Public Sub ReplaceKeyAttributesInHobjectDBObject(ByVal xmlObject As XmlElement, _
                                                        ByVal classInfos As ClassInfo, _
                                                        ByVal newValuesCollection As Collection)
        Dim entry As DictionaryEntry
        Dim keyName, attributePath As String

        For Each entry In classInfos.IdBlockFields
            keyName = CType(entry.Key, String)
            attributePath = CType(entry.Value, String)

            ' Keys with any other path are held by another element in the tree and are left as
            ' they are. newValuesCollection must hold a value for every "." key or Item throws.
            If attributePath = "." Then
                'Id blocks are always in ObjectAttr nodes
                ReplaceAttributeInHObj(xmlObject, keyName, CType(newValuesCollection.Item(keyName), String))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces key values in node and all children of specified xml element
    ''' </summary>
    ''' <param name="xmlHObj">Node to follow. All its children are considered as well.</param>
    ''' <param name="classInfos">XML DOM containing config data.</param>
    ''' <param name="xmlHObjToFollow">Node from whch to take key valus to follow.</param>
    ''' <remarks>Simply a convenience method.</remarks>
    Public Sub ReplaceKeyInXml(ByVal xmlHObj As XmlElement, _
                                         ByVal classInfos As ClassInfoCollection, _
                                         ByVal xmlHObjToFollow As XmlElement)
        Dim idKeys As Collection
        Dim classInfo As ClassInfo

        Dim className As String

        className = xmlHObj.GetAttribute("Class")
        ' Classes are compared case-insensitively.
        If String.Compare(className, xmlHObjToFollow.GetAttribute("Class"), True, CultureInfo.CurrentCulture) <> 0 Then
            'Internal error: objects are of different classes.
            Throw New LanmelixException("Assert: invalid call to 'ReplaceKeyInXML' - objects of different class supplied.")
        End If
        classInfo = classInfos.Item(className)
        ' Only Result is used, so unset key fields of the followed object are not reported here.
        idKeys = GetKeyValuesCollection(xmlHObjToFollow, classInfo).Result
        ReplaceKeyInXml(xmlHObj, classInfos, idKeys)
    End Sub

    ''' <summary>
    ''' Replaces key values in xmlObject and all its children (targeting DBObjects too)
    ''' </summary>
    ''' <param name="xmlHObj">Node to follow. All its children are considered as well.</param>
    ''' <param name="classInfos">Xml DOM containing config data.</param>
    ''' <param name="newValuesCollection">Collection keyed in by attribute names which stores 
    ''' new values as of substitution in the tree.</param>
    ''' <remarks>For idBlock not present in newValues collection we assume no replacement has been made</remarks>
    Public Sub ReplaceKeyInXml(ByVal xmlHObj As XmlElement, _
                                         ByVal classInfos As ClassInfoCollection, _
                                         ByVal newValuesCollection As Collection)
        Dim idKeyValueCollectionInXml As Collection
        Dim classInfo As ClassInfo

        Dim className As String

        className = xmlHObj.GetAttribute("Class")
        classInfo = classInfos.Item(className)
        ' The current values are read from the tree before any change is made.
        idKeyValueCollectionInXml = GetKeyValuesCollection(xmlHObj, classInfo).Result

        ReplaceKeyInXml(xmlHObj, idKeyValueCollectionInXml, className, classInfo, newValuesCollection)
    End Sub

    ''' <summary>
    ''' Summary of ReplaceKeyInXml.
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="idBlockValuesCollection"></param>
    ''' <param name="className"></param>
    ''' <param name="classInfos"></param>
    ''' <param name="newValuesCollection"></param>
    ''' <remarks></remarks>
    Public Sub ReplaceKeyInXml(ByVal xmlHObj As XmlElement, _
                                        ByVal idBlockValuesCollection As Collection, _
                                        ByVal className As String, _
                                        ByVal classInfos As ClassInfo, _
                                        ByVal newValuesCollection As Collection)
        Dim dbObjectsXpathSelect As String
        Dim linkChildXpathSelect As String

        Dim xmlTreeDoc As XmlDocument
        Dim xmlSelectedElement As XmlElement

        'Prepare xpath condiiton for a specific HObject
        dbObjectsXpathSelect = CreateDBObjectXPathByKey(className, idBlockValuesCollection, classInfos)
        linkChildXpathSelect = dbObjectsXpathSelect

        xmlTreeDoc = xmlHObj.OwnerDocument

        ' Only keys stored on the object itself (path ".") are rewritten. This happens in the
        ' HObject, in each DBObject under a matching Link and in each matching ObjectSet entry.
        ReplaceKeyAttributesInHobjectDBObject(xmlHObj, classInfos, newValuesCollection)

        'Replacement in links for given object
        For Each xmlSelectedElement In xmlTreeDoc.SelectNodes("//Links/*/Link[" & _
                                                                linkChildXpathSelect & _
                                                                "]/DBObject")
            ReplaceKeyAttributesInHobjectDBObject(xmlSelectedElement, classInfos, newValuesCollection)
        Next

        For Each xmlSelectedElement In xmlTreeDoc.SelectNodes("//ObjectSet/" & dbObjectsXpathSelect)
            'Replace key values
            ReplaceKeyAttributesInHobjectDBObject(xmlSelectedElement, classInfos, newValuesCollection)
        Next
    End Sub


    ''' <summary>
    ''' Public accessories
    ''' -testing object attributes
    ''' </summary>  
    ''' <param name="xmlHObj"></param>
    ''' <param name="attributeName"></param>
    ''' <returns>If attribute exists then returns as xmlElement otherwice returns an empty xml object</returns>
    ''' <remarks></remarks>
    Public Function GetObjectAttribute(ByVal xmlHObj As XmlElement, ByVal attributeName As String) As XmlElement
        If xmlHObj Is Nothing Then
            Return Nothing
        End If
        Return CType(xmlHObj.SelectSingleNode("ObjectAttr[@Name='" & attributeName & "']"), XmlElement)
    End Function

    ''' <summary>
    ''' -retrieving attributes values
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="attributeName"></param>
    ''' <returns>Attribute's value</returns>
    ''' <remarks></remarks>
    Public Function GetObjectAttributeValue(ByVal xmlHObj As XmlElement, ByVal attributeName As String) As String
        Dim xmlAttribute As XmlElement

        xmlAttribute = GetXmlIdObjectAttribute(xmlHObj, attributeName)
        If xmlAttribute IsNot Nothing Then
            Return xmlAttribute.GetAttribute("Value")
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Summary of GetXmlIdObjectAttribute.
    ''' </summary>
    ''' <param name="xmlHObj"></param>
    ''' <param name="xmlIdName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXmlIdObjectAttribute(ByVal xmlHObj As XmlElement, _
                                                   ByVal xmlIdName As String) As XmlElement
        Return GetObjectAttribute(xmlHObj, xmlIdName)
    End Function

    Public Function GetXmlIdValue(ByVal xmlHObj As XmlElement, ByVal xmlIdName As String) As String
        Dim xmlIdNameAttribute As XmlElement
        xmlIdNameAttribute = GetXmlIdObjectAttribute(xmlHObj, xmlIdName)

        If xmlIdNameAttribute Is Nothing Then
            Return String.Empty
        End If
        Return xmlIdNameAttribute.GetAttribute("Value")
    End Function

    Public Function GetGuidValue(ByVal xmlHObj As XmlElement, ByVal classInfo As ClassInfo) As String
        Dim xmlAttribute As XmlElement

        'Just for Hobjects

        If xmlHObj Is Nothing Then Return String.Empty
        ' GlobalIdFieldName names the ObjectAttr that holds the value. The empty string is
        ' returned when that ObjectAttr is absent.
        xmlAttribute = CType(xmlHObj.SelectSingleNode("ObjectAttr[@Name='" & classInfo.GlobalIdFieldName & "']"), XmlElement)
        If xmlAttribute IsNot Nothing Then
            Return xmlAttribute.GetAttribute("Value")
        End If
        Return String.Empty
    End Function

    Public Function GetGuidValue(ByVal xmlHObj As XmlElement, ByVal classInfos As ClassInfoCollection) As String
        Dim className As String

        If xmlHObj Is Nothing Then Return String.Empty
        className = xmlHObj.GetAttribute("Class")
        ' The Root element returns the empty string without a class lookup.
        If String.Compare(className, "Root", True, CultureInfo.CurrentCulture) = 0 Then Return String.Empty

        Return GetGuidValue(xmlHObj, classInfos.Item(className))

    End Function

    ''' <summary>
    ''' Caters for Delayed appending to idBlock.
    ''' </summary>
    ''' <param name="xmlObject">HObject to which idBlock to be appended.</param>
    ''' <param name="className">The name of class around HObject.</param>
    ''' <param name="idBlockValuesCollection">The collection of Object Attributes for IDBlock.</param>
    ''' <param name="classInfos">The source of configuration (LANMELIXClassInfo.xsd) file.</param>
    ''' <param name="domain">The name of domain.</param>
    ''' <param name="isOut">An indicator for Output.</param>
    ''' <param name="isFixInTobis">Fixing the action of E-land (In the default state Fix=0).</param>
    ''' <remarks>IDBlock to be appended instantly as the action after appending of a certain HObject.</remarks>
    Public Sub BuildPostponedRegisteredListIdBlock(ByVal xmlObject As XmlElement, _
                                                          ByVal className As String, _
                                                          ByVal idBlockValuesCollection As Collection, _
                                                          ByVal classInfos As ClassInfoCollection, _
                                                          ByVal domain As String, _
                                                          ByVal isOut As Boolean, _
                                                          ByVal isFixInTobis As Boolean)
        Dim idKeyName As String
        Dim idKeyValue As String

        Dim xmlDocument As XmlDocument
        Dim xmlIdBlock As XmlElement
        Dim xmlProperty As XmlElement

        xmlDocument = xmlObject.OwnerDocument
        'The first part - to create IDBlock
        xmlIdBlock = CType(xmlObject.AppendChild(xmlDocument.CreateElement("IDBlock")), XmlElement)
        'Attributes for IDBlock
        xmlIdBlock.SetAttribute("ObjectClassName", classInfos.Item(className).TobisClassName)
        xmlIdBlock.SetAttribute("DomainName", domain)
        'The new attributes of IDBlock like Output and Fix are below
        If isOut Then xmlIdBlock.SetAttribute("Output", "1")
        If isFixInTobis Then xmlIdBlock.SetAttribute("Fix", "1")

        'The second part - to create SubNodes for IDBlock using the standard way for subnodes
        For Each idKeyName In classInfos.Item(className).IdBlockFields.Keys
            xmlProperty = xmlDocument.CreateElement("Property")
            idKeyValue = CType(idBlockValuesCollection.Item(idKeyName), String)
            xmlProperty.SetAttribute("Name", idKeyName)
            xmlProperty.SetAttribute("Value", idKeyValue)

            xmlIdBlock.AppendChild(xmlProperty)
        Next
    End Sub

    Public Function MergeTrees(ByVal xmlTree1 As XmlElement, _
                                      ByVal xmlTree2 As XmlElement, _
                                      ByVal xmlIdName As String) As XmlDocument
        Dim xmlAttribute As XmlNode
        Dim xmlNamespaceManager As XmlNamespaceManager

        Dim xmlStyleSheet As XmlDocument
        Dim xmlMergeRootDoc As XmlDocument
        Dim xmlMergeRoot As XmlElement
        Dim xmlTransform As XslCompiledTransform

        xmlStyleSheet = New XmlDocument
        xmlStyleSheet.Load(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), "MergeXml.xsl"))

        'set xmlnamespave manager to be able to resolve xsl:key tag
        xmlNamespaceManager = New XmlNamespaceManager(xmlStyleSheet.NameTable)
        xmlNamespaceManager.AddNamespace("xsl", NamespaceXsl)
        'assign name of Xml Id Attribute from Config.
        xmlAttribute = xmlStyleSheet.SelectSingleNode("//xsl:key[@name='HObject_key']/@use", xmlNamespaceManager)
        ' XSLT does not allow a variable reference inside the use attribute of xsl:key. So the
        ' $XMLID_name placeholder is replaced in the stylesheet text with a quoted literal before
        ' the stylesheet is applied. For an xmlIdName of Id, every occurrence becomes 'Id'. A name
        ' that contains an apostrophe would close the literal early.
        xmlAttribute.Value = Replace(xmlAttribute.Value, "$XMLID_name", "'" & xmlIdName & "'")

        xmlTransform = New XslCompiledTransform
        xmlTransform.Load(xmlStyleSheet, Nothing, Nothing)

        xmlMergeRootDoc = New XmlDocument
        ' The stylesheet reads both trees from this wrapper: Merge/Data1 holds a deep copy of the
        ' first tree and Merge/Data2 a deep copy of the second. ImportNode copies, so the caller's
        ' trees are left unchanged.
        xmlMergeRoot = CType(xmlMergeRootDoc.AppendChild(xmlMergeRootDoc.CreateElement("Merge")), XmlElement)
        xmlMergeRoot.AppendChild(xmlMergeRootDoc.CreateElement("Data1")).AppendChild(xmlMergeRootDoc.ImportNode(xmlTree1, True))
        xmlMergeRoot.AppendChild(xmlMergeRootDoc.CreateElement("Data2")).AppendChild(xmlMergeRootDoc.ImportNode(xmlTree2, True))

        ' The edited stylesheet text is what gets applied. XMLID_name is also passed in as an
        ' ordinary parameter.
        Return FastTransform(xmlMergeRootDoc, xmlStyleSheet, xmlIdName)

    End Function

    Public Function FastTransform(ByVal xmlInput As XmlDocument, _
                                         ByVal xmlStyleSheet As XmlDocument, _
                                         ByVal xmlIdName As String) As XmlDocument
        Dim unthreadedProcessor As MSXML2.IXSLProcessor

        Dim xmlResult As XmlDocument

        Dim xmlFastInput As MSXML2.FreeThreadedDOMDocument
        Dim xmlFastStylesheet As MSXML2.FreeThreadedDOMDocument

        xmlFastInput = New MSXML2.FreeThreadedDOMDocument
        ' InnerXml of an XmlDocument is its whole serialized content, so input and stylesheet
        ' cross into MSXML as text. No node is shared with the .NET documents.
        xmlFastInput.loadXML(xmlInput.InnerXml)

        ' XSLTemplate only accepts a free-threaded DOM as its stylesheet, which is why both
        ' documents are FreeThreadedDOMDocument.
        xmlFastStylesheet = New MSXML2.FreeThreadedDOMDocument
        xmlFastStylesheet.loadXML(xmlStyleSheet.InnerXml)

        With New MSXML2.XSLTemplate
            .stylesheet = xmlFastStylesheet
            unthreadedProcessor = .createProcessor
        End With

        With unthreadedProcessor
            .input = xmlFastInput
            ' The top-level parameter XMLID_name is set with no namespace URI. It must be added
            ' before transform runs.
            .addParameter("XMLID_name", xmlIdName, "")
            .transform()
        End With

        xmlResult = New XmlDocument
        ' The processor output is a string. It must be well-formed XML with a single root element,
        ' or LoadXml throws.
        xmlResult.LoadXml(CStr(unthreadedProcessor.output))

        Return xmlResult
    End Function

    Public Function ValidateXmlConfigFile(ByVal configFileName As String) As ValidateReplyData
        Return ValidateConfigFile(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), "TDXMXMLConf.xsd"), configFileName)
    End Function

    Public Function ValidateConfigFiles(ByVal xmlConfigFile As XmlNode) As ValidateConfigFilesReplyData
        Dim processedFiles As New Collections.ArrayList
        Dim fileName As String
        Dim xeDbconfigFile As XmlElement
        Dim partialResult As ValidateReplyData
        Dim result As ValidateConfigFilesReplyData

        For Each xeDbconfigFile In xmlConfigFile.SelectNodes(".//CrossDomainInfo")
            fileName = xeDbconfigFile.GetAttribute("Name")
            ' Repeats are skipped by exact, case-sensitive file name, so each file is validated
            ' once per pass.
            If Not processedFiles.Contains(fileName) Then
                'Validate only newly added config files
                partialResult = ValidateConfigFile(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), "TDXMDBConfig.xsd"), fileName)
                ' The first invalid file ends the whole call, and later files are not checked.
                If Not partialResult.Result Then
                    result = New ValidateConfigFilesReplyData(partialResult.ValidationMessage, ValidateConfigFilesResult.DBConfigNotValid)
                    GoTo Finally_1
                End If
                processedFiles.Add(fileName)
            End If
        Next

        ' The list is reset, so a file named under ClassInfo is checked against its own schema
        ' even if it already appeared under CrossDomainInfo.
        processedFiles = New Collections.ArrayList
        For Each xeDbconfigFile In xmlConfigFile.SelectNodes(".//ClassInfo")
            fileName = xeDbconfigFile.GetAttribute("Name")
            If Not processedFiles.Contains(fileName) Then
                'Validate only newly added config files
                partialResult = ValidateConfigFile(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), "LANMELIXClassInfo.xsd"), fileName)
                If Not partialResult.Result Then
                    result = New ValidateConfigFilesReplyData(partialResult.ValidationMessage, ValidateConfigFilesResult.ClassInfoNotValid)
                    GoTo Finally_1
                End If
                processedFiles.Add(fileName)
            End If
        Next

        ' This point is reached only when every listed file passed.
        Return New ValidateConfigFilesReplyData

Finally_1:
        Return result

    End Function

    ''' <summary>
    ''' Summary of ValidateConfigFile.
    ''' </summary>
    ''' <param name="schemaFile"></param>
    ''' <param name="xmlFileName"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The program flow stopped at the first error, but for some erroneous files XmlSchemaException is thrown
    ''' In this cases program flow stops the xml validation occured and the exception handling take place here.
    ''' </remarks>
    Private Function ValidateConfigFile(ByVal schemaFile As String, ByVal xmlFileName As String) As ValidateReplyData
        Dim targetNamespace As String
        Dim xmlFileAsDoc As XmlDocument
        Dim xeRoot As XmlElement
        Dim xmlCache As MSXML2.XMLSchemaCache40

        Dim result As ValidateReplyData

        xmlFileAsDoc = New XmlDocument
        xmlCache = New MSXML2.XMLSchemaCache40
        'Targetted namespave MUST be read from schema file
        targetNamespace = GetTargetNamespace(schemaFile)
        'Otherwice from xmlConfig file
        xmlFileAsDoc.Load(xmlFileName)
        xeRoot = xmlFileAsDoc.DocumentElement

        ' The root namespace is compared with targetNamespace case-insensitively. A different
        ' namespace throws rather than giving a failed reply. An empty or equal namespace goes on
        ' to validation.
        Select Case CheckNamespaceInXml(xeRoot, targetNamespace)
            Case NamespaceCompareResult.ncrNamespaceNotEqual
                'different namespaces case
                'name of schema file vs name of xmlfile
                Throw New LanmelixException("Error: Namespaces in " & schemaFile & " and in coresponding XML file are different.")
                'empty namespace case
                '1a. add namespace to initial xmldocument
                'or add different namespace to same file (in scope of data import)
                'validate against (targetNamespace)
            Case Else
                'add xsd to cache
                Try
                    ' The schema cache is used only to see whether the schema loads.
                    xmlCache.add(targetNamespace, schemaFile)
                Catch ex As XmlSchemaException
                    result = New ValidateReplyData(ex.Message, False)
                    GoTo Finally_1
                Catch ex As System.Runtime.InteropServices.COMException
                    result = New ValidateReplyData(ex.Message, False)
                    GoTo Finally_1
                End Try
                If Not xeRoot.HasAttribute("xmlns") Then
                    xeRoot.SetAttribute("xmlns", targetNamespace)
                End If

                'The validation process itself is placed into the class level function
                Return ValidateXmlWithSchema(xeRoot, schemaFile, targetNamespace)
        End Select

Finally_1:
        Return result
    End Function

    Public Function ValidateXmlWithSchemaAsText(ByVal xml As XmlElement, _
                                                        ByVal schemaAsText As String, _
                                                        ByVal schemaTargetNamespace As String) As ValidateReplyData
        Try
            Dim xmlrdr As XmlReader
            Dim validationHandler As ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationEventHandler)
            xmlrdr = XmlReader.Create(New System.IO.StringReader(schemaAsText))

            'In .Net 2.0 Document doesn't have any more Validate(schema) method
            'Then if you'd like to check a singlle eleent against scheme I see
            'no other way then create a separate empty document add needed schema
            'And then import given node into this document
            Dim xdElement As New XmlDocument
            xdElement.AppendChild(xdElement.ImportNode(xml, True))
            xdElement.Schemas.Add(schemaTargetNamespace, xmlrdr)
            g_sValidationError = Nothing
            xdElement.Validate(validationHandler)
            If g_sValidationError IsNot Nothing Then Return New ValidateReplyData(g_sValidationError, False)
        Catch ex As XmlException
            Console.WriteLine(ex.Message)

            Return New ValidateReplyData(ex.Message, False)
        End Try

        Return New ValidateReplyData
    End Function

    ''' <summary>
    ''' Summary of ValidateXmlWithSchema.
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <param name="schemaFile"></param>
    ''' <param name="schemaTargetNamespace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateXmlWithSchema(ByVal xml As XmlElement, _
                                                 ByVal schemaFile As String, _
                                                 ByVal schemaTargetNamespace As String) As ValidateReplyData
        Try
            Dim validationHandler As ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationEventHandler)

            'In .Net 2.0 Document doesn't have any more Validate(schema) method
            'Then if you'd like to check a singlle eleent against scheme I see
            'no other way then create a separate empty document add needed schema
            'And then import given node into this document
            xml.OwnerDocument.Schemas.Add(schemaTargetNamespace, schemaFile)
            ' Validate checks the whole owner document, not only the given element, against every
            ' schema added to it. Schemas.Add accumulates across calls on the same document.
            g_sValidationError = Nothing
            xml.OwnerDocument.Validate(validationHandler)
            If g_sValidationError IsNot Nothing Then Return New ValidateReplyData(g_sValidationError, False)
        Catch ex As XmlException
            Console.WriteLine(ex.Message)
            Return New ValidateReplyData(ex.Message, False)
        End Try

        Return New ValidateReplyData
    End Function

    ''' <summary>
    ''' Summary of ValidationEventHandler.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)

        ' Errors and warnings are written to the console; the first error is kept for the reply.
        Select Case e.Severity

            Case XmlSeverityType.Error
                Console.WriteLine("Error: {0}", e.Message)
                If g_sValidationError Is Nothing Then g_sValidationError = e.Message
            Case XmlSeverityType.Warning
                Console.WriteLine("Warning {0}", e.Message)
        End Select

    End Sub

    ''' <summary>
    ''' Summary of NamespaceCompareResult.
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum NamespaceCompareResult
        ncrNamespaceEmpty = 0
        ncrNamespaceEqual = 1
        ncrNamespaceNotEqual = 2
    End Enum

    ''' <summary>
    ''' Summary of CheckNamespaceInXML.
    ''' </summary>
    ''' <param name="xe"></param>
    ''' <param name="sTargetNamespace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckNamespaceInXml(ByVal xe As XmlElement, ByVal sTargetNamespace As String) As NamespaceCompareResult
        Dim iStringCompareResult As Integer

        If xe.NamespaceURI = "" Then
            Return NamespaceCompareResult.ncrNamespaceEmpty
        End If
        iStringCompareResult = String.Compare(xe.NamespaceURI, sTargetNamespace, True, CultureInfo.CurrentCulture)
        If iStringCompareResult <> 0 Then
            Return NamespaceCompareResult.ncrNamespaceNotEqual
        Else
            If iStringCompareResult = 0 Then
                Return NamespaceCompareResult.ncrNamespaceEqual
            Else
                Return NamespaceCompareResult.ncrNamespaceEmpty
            End If
        End If
    End Function

    ''' <summary>
    ''' Obtains targetNamespace from xsd schema file
    ''' </summary>
    ''' <param name="xsdFileName">Namespace of this xsd file is returned</param>
    ''' <returns>targetNamespace</returns>
    ''' <remarks></remarks>
    Public Function GetTargetNamespace(ByVal xsdFileName As String) As String
        Dim xmlFile As XmlDocument
        Dim xnt As NameTable
        Dim xnsm As XmlNamespaceManager

        xmlFile = New XmlDocument
        xnt = New NameTable
        xnsm = New XmlNamespaceManager(xnt)
        xmlFile.Load(xsdFileName)

        xnsm.AddNamespace("xs", NamespaceSchema)

        ' The schema root must carry targetNamespace. Otherwise Attributes returns Nothing and
        ' Value throws.
        Return xmlFile.DocumentElement.SelectSingleNode("//xs:schema", xnsm).Attributes("targetNamespace").Value
    End Function


#End Region

    Public Function Quote4XmlSelect(ByVal selectText As String) As String
        ' XPath 1.0 literals have no escape: the text is quoted with the quote it lacks, and
        ' one holding both is joined with concat, so it's becomes "it's".
        If Not selectText.Contains("'") Then Return "'" & selectText & "'"
        If Not selectText.Contains("""") Then Return """" & selectText & """"
        Return "concat('" & selectText.Replace("'", "', ""'"", '") & "')"
    End Function

#Region "Password functionality"

    ''' <summary>
    ''' Summary of AskForPassword.
    ''' </summary>
    ''' <param name="dialogTitle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AskForPassword(ByVal dialogTitle As String) As LanmelixCredentials
        Dim dialog As AskForPassword
        dialog = New AskForPassword
        dialog.Init(dialogTitle)
        dialog.ShowDialog()
        Return New LanmelixCredentials(dialog.UserName, dialog.Password)
    End Function

    ''' <summary>
    ''' Checks if HyperDoc password is stored in context.
    ''' </summary>
    ''' <param name="xmlContext">Xml Window context</param>
    ''' <param name="passwordType"></param>
    ''' <returns>User name and password</returns>
    ''' <remarks>If Hyperdoc password is set in context then 
    ''' user is not prompted for password and this property is used.
    ''' </remarks>
    Public Function CheckUserPasswordPropertyInContext(ByVal xmlContext As XmlElement, ByVal passwordType As PasswordType) As LanmelixCredentials
        Dim result As LanmelixCredentials
        result = New LanmelixCredentials
        Select Case passwordType
            Case PasswordType.Tobis
                result.UserName = GetPropertyInContext(xmlContext.OwnerDocument, ContextTobisUserName)
                result.Password = GetPropertyInContext(xmlContext.OwnerDocument, ContextTobisPassword)
            Case PasswordType.Hdoc
                result.UserName = GetPropertyInContext(xmlContext.OwnerDocument, ContextHdocUserName)
                result.Password = GetPropertyInContext(xmlContext.OwnerDocument, ContextHdocPassword)
        End Select

        ' Only the user name decides: a password without a user name counts as not set. A
        ' PasswordType other than the two handled also returns Nothing.
        If result.UserName = "" Then
            Return Nothing
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Summary of SetUserPasswordPropertyInContext.
    ''' </summary>
    ''' <param name="userName"></param>
    ''' <param name="password"></param>
    ''' <param name="xmlContext"></param>
    ''' <param name="passwordType"></param>
    ''' <remarks></remarks>
    Public Sub SetUserPasswordPropertyInContext(ByVal userName As String, _
                                                       ByVal password As String, _
                                                       ByVal xmlContext As XmlElement, _
                                                       ByVal passwordType As PasswordType)

        Select Case passwordType
            Case PasswordType.Tobis
                SetPropertyInContext(xmlContext.OwnerDocument, ContextTobisUserName, userName)
                SetPropertyInContext(xmlContext.OwnerDocument, ContextTobisPassword, password)
            Case PasswordType.Hdoc
                SetPropertyInContext(xmlContext.OwnerDocument, ContextHdocUserName, userName)
                SetPropertyInContext(xmlContext.OwnerDocument, ContextHdocPassword, password)
        End Select
    End Sub

    ''' <summary>
    ''' Summary of SelectTobisPassword.
    ''' </summary>
    ''' <param name="xmlTobis"></param>
    ''' <param name="xmlContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectTobisPassword(ByVal xmlTobis As XmlElement, ByVal xmlContext As XmlElement) As System.Net.NetworkCredential
        Dim xmlSecurity As XmlElement
        Dim tobisCredentials As LanmelixCredentials
        Dim result As System.Net.NetworkCredential

        xmlSecurity = CType(xmlTobis.SelectSingleNode("Security"), XmlElement)
        result = New System.Net.NetworkCredential
        'First check if password is set in Context
        'if yes then take it from there and return
        tobisCredentials = CheckUserPasswordPropertyInContext(xmlContext, PasswordType.Tobis)
        ' Credentials already in context take priority over config. Once a plain or encrypted read
        ' stores them, later calls skip config entirely.
        If Not tobisCredentials Is Nothing Then
            result.UserName = tobisCredentials.UserName
            result.Password = tobisCredentials.Password
        ElseIf Not xmlSecurity Is Nothing Then
            'If security section is set in Config then proceed
            'Obtain password for further work
            If xmlSecurity.HasAttribute("PasswordMode") Then
                Dim sPasswordMode As String
                ' The mode is compared after UCase, so Plain, plain and PLAIN all match.
                sPasswordMode = UCase(xmlSecurity.GetAttribute("PasswordMode"))
                Select Case sPasswordMode
                    Case "PLAIN"
                        'read password from config
                        result.Password = xmlSecurity.GetAttribute("Pass")
                        result.UserName = xmlSecurity.GetAttribute("User")
                        SetUserPasswordPropertyInContext(result.UserName, result.Password, xmlContext, PasswordType.Tobis)
                    Case "ENCRYPTED"
                        'get encrypted password from config, decrypt it
                        'and save it to context object
                        Try
                            result.UserName = xmlSecurity.GetAttribute("User")
                            result.Password = MiniCrypt.Decrypt(xmlSecurity.GetAttribute("Pass"))
                            SetUserPasswordPropertyInContext(result.UserName, result.Password, xmlContext, PasswordType.Tobis)
                        Catch ex As Exception
                            Throw New LanmelixException("You set PasswordMode to 'Encrypted', but TOBIS password is not proper encrypted.")
                        End Try
                    Case "ASK"
                        'ask for password (and userName) to access TOBIS
                        'Result is nothing because we handle it later as no-need for password from config
                        Return Nothing
                    Case Else
                        Throw New LanmelixException("PasswordMode should be only 'plain', 'encrypted' or 'ask'.")
                End Select
            Else
                'Old style config
                result.Password = xmlSecurity.GetAttribute("Pass")
                result.UserName = xmlSecurity.GetAttribute("User")
            End If
        End If
        ' When neither context nor a Security section supplies anything, an empty
        ' NetworkCredential is returned, not Nothing.
        Return result
    End Function

    ''' <summary>
    ''' Selects password for lanmelix access to HyperDoc.
    ''' </summary>
    ''' <param name="xmlContext">Context for the given transaction.</param>
    ''' <param name="xmlHdocSection">Config Hdoc section for the given transaction.</param>
    ''' <returns>User credentials to access HyperDoc</returns>
    ''' <remarks>Different kind of behaviour depending on passwordMode attribute of configuration
    ''' of 'Hdoc' element.</remarks>
    Public Function SelectHdocPassword(ByVal xmlContext As XmlElement, ByVal xmlHdocSection As XmlElement, ByVal iniFileName As String) As LanmelixCredentials
        Dim result As LanmelixCredentials

        'Normally hyperdoc is accessed by using current user credentials
        'Think carefully if you wouild like to add this kind of parameters to config 
        'NO defaults for password allowed, we need a proper physical password to access
        'TOBIS from hyperdoc. We pass it as NetworkCredentials - hence domain name is
        'somewherein this object as well..

        result = New LanmelixCredentials(True)
        Dim sPasswordMode As String
        ' A missing PasswordMode yields an empty string and ends in the Case Else exception. There
        ' is no default mode.
        sPasswordMode = UCase(xmlHdocSection.GetAttribute("PasswordMode"))
        Select Case sPasswordMode
            'Plain text
            Case "PLAIN"
                'read password from config
                result.UserName = xmlHdocSection.GetAttribute("UserName")
                result.Password = xmlHdocSection.GetAttribute("Password")
                SetUserPasswordPropertyInContext(result.UserName, result.Password, xmlContext, PasswordType.Hdoc)
            Case "ENCRYPTED"
                'get encrypted password from config, decrypt it
                'and save it to a res object
                Try
                    result.UserName = xmlHdocSection.GetAttribute("UserName")
                    result.Password = MiniCrypt.Decrypt(xmlHdocSection.GetAttribute("Password"))
                    SetUserPasswordPropertyInContext(result.UserName, result.Password, xmlContext, PasswordType.Hdoc)
                Catch ex As Exception
                    Throw New LanmelixException("You set PasswordMode to 'Encrypted', but HyperDoc password is not proper encrypted.")
                End Try
            Case "ASK"
                ' ASK leaves user name and password unset and marks Result False, so the caller
                ' prompts.
                result.Result = False
            Case "INI"
                ' INI credentials are stored in context like plain and encrypted ones.
                result = GetHdocCredentialsFromIni(iniFileName)
                SetUserPasswordPropertyInContext(result.UserName, result.Password, xmlContext, PasswordType.Hdoc)
            Case Else
                Throw New LanmelixException("PasswordMode should be only 'plain', encrypted', 'ask' or 'ini'.")
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Reads credentials from HDoc init file
    ''' </summary>
    ''' <param name="iniFileName">Name of ini file.</param>
    ''' <returns>User credentials to access HyperDoc.</returns>
    ''' <remarks></remarks>
    Public Function GetHdocCredentialsFromIni(ByVal iniFileName As String) As LanmelixCredentials
        Dim result As LanmelixCredentials
        Dim dbType As String

        result = New LanmelixCredentials(True)

        ' A missing DBType is treated as Access. The comparison is exact and case-sensitive, so
        ' any other type leaves the credentials as constructed.
        dbType = GetProfileString(iniFileName, "Database Settings", "DBType", "Access")
        If dbType = "Access" Then
            result.UserName = GetProfileString(iniFileName, "Access Settings", "UserName", Nothing)
            result.Password = GetProfileString(iniFileName, "Access Settings", "Password", Nothing)
        ElseIf dbType = "ODBC" Then
            result.UserName = GetProfileString(iniFileName, "ODBC Settings", "UserName", Nothing)
            result.Password = GetProfileString(iniFileName, "ODBC Settings", "Password", Nothing)
        End If
        Return result
    End Function

#End Region
    ''' <summary>
    ''' Summary of GetFirstElement.
    ''' </summary>
    ''' <param name="ht"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstElement(ByVal ht As Hashtable) As DictionaryEntry
        Dim en As IEnumerator
        Dim dictionaryEntry As DictionaryEntry
        en = ht.GetEnumerator
        ' Hashtable order is not defined, so with more than one entry the entry returned is
        ' arbitrary. An empty table gives a DictionaryEntry whose Key and Value are Nothing.
        If en.MoveNext() Then
            Return CType(en.Current, DictionaryEntry)
        Else
            Return dictionaryEntry
        End If
    End Function

    ''' <summary>
    ''' Summary of CanonicalForm.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanonicalForm(ByVal name As String) As String
        Return UCase(name)
    End Function
End Module
End Namespace
