Option Explicit On

Imports System.Xml
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports System.IO

Namespace Base

    ''' <summary>
    ''' Provide with database conversion information for the lanmelix
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DBConvertedInfo

#Region "Variables & Constants"

        ''' <summary>
        ''' Key for Documents without a DocType attribute. It is also the fallback for document
        ''' types that are not configured.
        ''' </summary>
        Const DEF_DOC_TYPE As String = "$DefDocType"

        ' Holds the database convertion IDs for the input objects and
        ' attributes as keys and the indexes into the list of object and
        ' atrributes as values.
        Private m_DBConvInp As Hashtable

        ' Holds the database convertion IDs for the output objects and
        ' attributes as keys and the indexes into the list of object and
        ' atrributes as values.
        Private m_DBConvOut As Hashtable

        ' Holds the database convertion IDs for the documents 
        ' attributes as keys and the indexes into the list for the
        ' given document attributes.
        Private m_DBConvDoc As Hashtable


        ' List of object and attributes.
        Private m_DBClassInfo As Collection(Of DBConvertedClassInfo)

        ' List of documents and their attributes.
        Private m_DBDocInfo As Collection(Of DBConvertedDocumentInfo)

#End Region

#Region "Construction"

        ''' <summary>
        ''' Standard constructor
        ''' only used for mock test
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' With Nothing, the mapping is read from HDocDBConv.xml next to the assembly.
            InitDBConvInfo(Nothing, False)
        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="xmlElement">XmlElement with cross domain information</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal xmlElement As XmlElement)
            ' The element's FI2Object/DBObject and FI2Field/DBField attributes may be rewritten in
            ' uppercase.
            InitDBConvInfo(xmlElement, False)
        End Sub

        ''' <summary>
        ''' Constructor for import
        ''' </summary>
        ''' <param name="xmlElement">XmlElement with cross domain information</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal xmlElement As XmlElement, ByVal isExport As Boolean)
            ' isExport True uppercases the FI2 names. False uppercases the DB names.
            InitDBConvInfo(xmlElement, isExport)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' class information
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DBClassInfo() As Collection(Of DBConvertedClassInfo)
            Get
                Return m_DBClassInfo
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Return the DBConvertedClassInfo depending on the input classname
        ''' </summary>
        ''' <param name="inputClassName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDBConvertedClassByInputName(ByVal inputClassName As String) As DBConvertedClassInfo
            If m_DBConvInp.Contains(inputClassName) Then
                Return m_DBClassInfo(CInt(m_DBConvInp(inputClassName)))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Return the DBConvertedClassInfo depending on the output classname
        ''' </summary>
        ''' <param name="outputClassName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDBConvertedClassByOutputName(ByVal outputClassName As String) As DBConvertedClassInfo
            If m_DBConvOut.Contains(outputClassName) Then
                Return m_DBClassInfo(CInt(m_DBConvOut(outputClassName)))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Return the DBConvertedDocumentInfo with the name documentType.
        ''' </summary>
        ''' <param name="documentType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDBConvertedDocumentByDocumentType(ByVal documentType As String) As DBConvertedDocumentInfo
            Dim iIndex As Integer

            ' Lookup order: exact document type, then DEF_DOC_TYPE, then the first configured
            ' document. Nothing is returned only when no document is configured.
            If m_DBConvDoc.Count = 0 Then
                Return Nothing
            End If

            ' The Hashtable indexer returns Nothing for a missing key, so no Contains check is
            ' needed. Keys are case-sensitive.
            Dim iValue As Object = m_DBConvDoc(documentType)
            If iValue Is Nothing Then
                iValue = m_DBConvDoc(DEF_DOC_TYPE)
            End If
            If iValue Is Nothing Then
                iIndex = 0
            Else
                iIndex = CInt(iValue)
            End If

            Return m_DBDocInfo(iIndex)
        End Function

        ''' <summary>
        ''' Return the input attribute name of the the output class and attribute name
        ''' </summary>
        ''' <param name="outputClassName">Name of the output class</param>
        ''' <param name="outputAttributeName">Name of the output attribute</param>
        ''' <returns>Object attribute information of the input class and attribute</returns>
        ''' <remarks>This method is used in the TobisServer, because of the input data from HDoc, only the output classnames and attributenames are familiar, but this method is called with the output information. The input names must be identified to the output.</remarks>
        Public Function GetInputObjectAttributeName(ByVal outputClassName As String, ByVal outputAttributeName As String) As ObjectAttributeReplyData
            Dim dbCiA As DBConvertedAttributesInfo
            Dim dbCi As DBConvertedClassInfo
            Dim objectAttributeData As New ObjectAttributeReplyData()

            dbCi = GetDBConvertedClassByOutputName(outputClassName)

            ' outputClassName must be a mapped output class; dbCi is used without a check for
            ' Nothing.
            objectAttributeData.ObjectClassName = dbCi.InputClassName
            dbCiA = dbCi.GetDBConvertedAttributeByOutputName(outputAttributeName)
            If Not dbCiA Is Nothing Then
                objectAttributeData.ObjectAttributeName = dbCiA.InputName
            Else
                ' An unmapped attribute still returns the class name, with an empty attribute
                ' name.
                objectAttributeData.ObjectAttributeName = ""
            End If

            Return objectAttributeData
        End Function

        ''' <summary>
        ''' Return the output attribute name of the the input class and attribute name
        ''' </summary>
        ''' <param name="inputClassName">Name of the inpiut class</param>
        ''' <param name="inputAttributeName">Name of the input attribute</param>
        ''' <returns>Object attribute information of the output class and attribute</returns>
        ''' <remarks></remarks>
        Public Function GetOutputObjectAttributeName(ByVal inputClassName As String, ByVal inputAttributeName As String) As ObjectAttributeReplyData
            Dim dbCiA As DBConvertedAttributesInfo
            Dim dbCi As DBConvertedClassInfo
            Dim objectAttributeData As New ObjectAttributeReplyData()

            dbCi = GetDBConvertedClassByInputName(inputClassName)

            ' inputClassName must be a mapped input class; dbCi is used without a check for
            ' Nothing.
            objectAttributeData.ObjectClassName = dbCi.OutputClassName

            dbCiA = dbCi.GetDBConvertedAttributeByInputName(inputAttributeName)
            If Not dbCiA Is Nothing Then
                objectAttributeData.ObjectAttributeName = dbCiA.OutputName
            Else
                objectAttributeData.ObjectAttributeName = ""
            End If

            Return objectAttributeData
        End Function

        ''' <summary>
        ''' Returns the names of the input document attributes that correnspond
        ''' to the given output document attributes
        ''' </summary>
        ''' <param name="documentType">Type of the document to search in</param>
        ''' <param name="outputAttributeName">Attribute name of the output.</param>
        ''' <returns> Input attribute name or an empty string if not found.</returns>
        ''' <remarks></remarks>
        Public Function GetInputDocumentAttributeName(ByVal documentType As String, ByVal outputAttributeName As String) As String
            Dim dbCiA As DBConvertedAttributesInfo = Nothing
            Dim dbCi As DBConvertedDocumentInfo = Nothing

            Dim attributeName As String = String.Empty

            ' When the document type is not configured, the default or first document is searched
            ' instead.
            dbCi = GetDBConvertedDocumentByDocumentType(documentType)
            If Not dbCi Is Nothing Then
                dbCiA = dbCi.GetDBConvertedAttributeByOutputName(outputAttributeName)
            End If
            If (Not dbCiA Is Nothing) Then
                attributeName = dbCiA.InputName
            End If

            Return attributeName
        End Function

        ''' <summary>
        ''' Returns the names of the output document attributes that correnspond
        ''' to the given input document attributes
        ''' </summary>
        ''' <param name="documentType">Type of the document to search in</param>
        ''' <param name="inputAttributeName">Attribute name of the input.</param>
        ''' <returns> output attribute name or an empty string if not found.</returns>
        ''' <remarks></remarks>
        Public Function GetOutputDocumentAttributeName(ByVal documentType As String, ByVal inputAttributeName As String) As String
            Dim dbCiA As DBConvertedAttributesInfo = Nothing
            Dim dbCi As DBConvertedDocumentInfo = Nothing

            Dim attributeName As String = ""

            dbCi = GetDBConvertedDocumentByDocumentType(documentType)
            If Not dbCi Is Nothing Then
                dbCiA = dbCi.GetDBConvertedAttributeByInputName(inputAttributeName)
            End If
            If (Not dbCiA Is Nothing) Then
                attributeName = dbCiA.OutputName
            End If

            Return attributeName
        End Function

#End Region

#Region "Private methods"

        ''' <summary>
        ''' First reads HDocDBConv.xml to find the different cross domain columns
        ''' </summary>
        ''' <remarks>
        ''' In HDocDBConv.xml there are different namespaces defined. This is necessary that only the values located
        ''' in the default namespaces are read out.
        ''' XPath expression are performed with a namespace manager therefore.
        ''' As the predicate of each XPath expression is determined over the namespace manager, namespace prefixes are necessary in each expression.
        ''' </remarks>
        Private Sub InitDBConvInfo(ByVal xe As XmlElement, Optional ByVal fIsExport As Boolean = False)

            Dim myXEList As XmlElement
            Dim myDocXE As XmlElement
            Dim myXML As XmlDocument
            Dim ciPos As Integer
            Dim docPos As Integer

            Dim nt As New NameTable()
            Dim xmlNsMgr As New XmlNamespaceManager(nt)

            Dim sDocType As String
            Dim sInpClsName As String = ""
            Dim sInpAtrName As String
            Dim sOutClsName As String = ""
            Dim sOutAtrName As String
            Dim sErrClassesMsg As String
            Dim sErrDocsMsg As String
            Dim ci As DBConvertedClassInfo
            Dim di As DBConvertedDocumentInfo

            ' Init members.
            sInpAtrName = ""
            sOutAtrName = ""
            sDocType = ""

            ' Format message strings.
            sErrClassesMsg = "Processing of 'CrossDomainInfo' file failed for object class '{0}/{1}' and attribute name '{2}/{3}'."
            sErrDocsMsg = "Processing of 'CrossDomainInfo' file failed for document type '{0}' and attribute name '{1}/{2}'."

            ' Create the hash tables for the object information.
            m_DBConvInp = New Hashtable
            m_DBConvOut = New Hashtable
            m_DBConvDoc = New Hashtable
            m_DBClassInfo = New Collection(Of DBConvertedClassInfo)
            m_DBDocInfo = New Collection(Of DBConvertedDocumentInfo)

            ' Read ObjectDB conversion information file.
            ' Default directory for this file is the installation directory.
            ' If xe is not provied then take it from a file.
            If (xe Is Nothing) Then
                Try
                    ' Passing Nothing loads HDocDBConv.xml from the directory of the assembly.
                    ' Only an XmlException is converted to LanmelixException; other load failures
                    ' propagate unchanged.
                    myXML = Misc.SafeLoadXml(Path.Combine(Path.GetDirectoryName(GetType(ClassInfoCollection).Assembly.Location), "HDocDBConv.xml"))
                Catch ex As XmlException
                    Throw New LanmelixException("InitDBConvInfo failed (load XML)")
                End Try

                xe = CType(myXML.SelectSingleNode("TDXMDBConfig"), XmlElement)
            End If

            Dim strNameSpace As String = Misc.GetTargetNamespace(Path.Combine(Path.GetDirectoryName( _
            GetType(Misc).Assembly.Location), "TDXMDBConfig.xsd"))

            ' Every XPath below needs the "t:" prefix. In XPath 1.0, an unprefixed name matches
            ' only elements in no namespace.
            xmlNsMgr.AddNamespace("t", strNameSpace)

            Try
                ' First step: Collect all data except parent information.
                For Each myXEList In xe.SelectNodes("t:Objects//t:Object", xmlNsMgr)

                    ' The attribute names are reset for each object, so a failure message never
                    ' shows an attribute of the previous object.
                    sInpAtrName = ""
                    sOutAtrName = ""
                    ' In export mode the FI2 names are uppercased, and ROOT is left as it is.
                    ' Otherwise the DB names are uppercased. The uppercased value is written back
                    ' into the passed XmlElement, so the caller's document is changed.
                    ' HasAttribute prevents an empty attribute from being created, because
                    ' GetAttribute returns "" when the attribute is missing.
                    If fIsExport _
                    AndAlso String.Compare(myXEList.GetAttribute("FI2Object"), _
                                           "ROOT", True, CultureInfo.CurrentCulture) <> 0 Then

                        ' Lookups by input name must use the same case: uppercase in export mode,
                        ' as written otherwise.
                        sInpClsName = UCase(myXEList.GetAttribute("FI2Object"))
                        If myXEList.HasAttribute("FI2Object") Then
                            myXEList.SetAttribute("FI2Object", sInpClsName)
                        End If

                        sOutClsName = myXEList.GetAttribute("DBObject")
                    Else
                        If String.Compare(myXEList.GetAttribute("DBObject"), _
                                          "ROOT", True, CultureInfo.CurrentCulture) <> 0 Then
                            sInpClsName = myXEList.GetAttribute("FI2Object")
                            ' Lookups by output name must be in uppercase in import mode.
                            ' m_DBConvOut keys and the later HDocDB checks depend on this.
                            sOutClsName = UCase(myXEList.GetAttribute("DBObject"))
                            If myXEList.HasAttribute("DBObject") Then
                                myXEList.SetAttribute("DBObject", sOutClsName)
                            End If
                        Else
                            sInpClsName = myXEList.GetAttribute("FI2Object")
                            sOutClsName = myXEList.GetAttribute("DBObject")
                        End If
                    End If

                    ' Only create a new entry if the class is not yet known.
                    Dim mustCreateNewEntry As Boolean = False

                    ' The input name decides whether a class is new. The output name is used only
                    ' when the input name is empty. If both are empty, no entry is made and the
                    ' element is skipped. A class that appears several times (e.g. USER as owner
                    ' and as last changer) gets one entry, and the attributes of its later
                    ' occurrences are not collected.
                    If (Not sInpClsName = "") Then
                        If (GetDBConvertedClassByInputName(sInpClsName) Is Nothing) Then
                            mustCreateNewEntry = True
                        End If
                    ElseIf (Not sOutClsName = "") Then
                        If (GetDBConvertedClassByOutputName(sOutClsName) Is Nothing) Then
                            mustCreateNewEntry = True
                        End If
                    End If

                    If (mustCreateNewEntry = True) Then
                        ci = New DBConvertedClassInfo
                        ci.InputClassName = sInpClsName
                        ci.OutputClassName = sOutClsName

                        ' Collect the attribute names and add keywords to lists.
                        CollectObjAttrs(myXEList, ci, xmlNsMgr, sInpAtrName, sOutAtrName, fIsExport)

                        ' Add new class info entry to collection.
                        m_DBClassInfo.Add(ci)
                        ' Entries are only appended, so CurrentIndex always equals the entry's
                        ' position in m_DBClassInfo. The hash table values and ParentIndex rely on
                        ' this.
                        ciPos = m_DBClassInfo.IndexOf(ci)
                        m_DBClassInfo.Item(ciPos).CurrentIndex = ciPos

                        ' Add conversion information to the hash tables.
                        If sInpClsName.Length > 0 AndAlso Not m_DBConvInp.Contains(ci.InputClassName) Then
                            m_DBConvInp.Add(ci.InputClassName, ciPos)

                        End If
                        If sOutClsName.Length > 0 AndAlso Not m_DBConvOut.Contains(ci.OutputClassName) Then
                            m_DBConvOut.Add(ci.OutputClassName, ciPos)
                        End If
                    End If

                Next
            Catch ex As Exception
                ' sInpClsName and sOutClsName hold the class names, and sInpAtrName and
                ' sOutAtrName the attribute names, of the element being processed when the failure
                ' happened.
                Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                    sErrClassesMsg, sInpClsName, sOutClsName, sInpAtrName, sOutAtrName), ex)
            End Try

            Try
                ' Second step: Traverse through the DB config file 
                ' and determine the parent for every object.
                For Each myXEList In xe.SelectNodes("t:Objects//t:Object", xmlNsMgr)
                    ' An Object with nested Objects is treated as a parent. Its Process elements
                    ' are only considered when it has no nested Object.
                    If Not (myXEList.SelectSingleNode("t:Object", xmlNsMgr) Is Nothing) Then

                        ' If it is a mother, set parent index for the leave objects.

                        ' We use the object class name and do not rely on some object index.
                        ' Therefore, objects having the same class (e.g. USER) may be
                        ' contained several times in the document. (E.g. if there are
                        ' two users defined: owner / last change)

                        For Each myXEClass As XmlElement In myXEList.SelectNodes("t:Object", xmlNsMgr)
                            ' DBObject takes precedence over FI2Object when a child element has
                            ' both.
                            If myXEClass.HasAttribute("DBObject") Then
                                ' Either we have DBObject meaning these are outputs
                                FindAndMark(myXEList, myXEClass.GetAttribute("DBObject"), True)
                            ElseIf myXEClass.HasAttribute("FI2Object") Then
                                ' or FI2Object meaning these are inputs.
                                FindAndMark(myXEList, myXEClass.GetAttribute("FI2Object"), False)
                            End If
                        Next

                    Else

                        ' If it is a child, set parent index for the process object.
                        ' Example: If we have i.e. <Process Class="KONTAKT" .../>,
                        ' set parent index for this Process-object to KONTAKT.
                        For Each myXEClass As XmlElement In myXEList.SelectNodes("t:Process", xmlNsMgr)
                            If Not myXEClass Is Nothing Then
                                If myXEClass.HasAttribute("Class") Then
                                    FindAndMark(myXEList, myXEClass.GetAttribute("Class"), False)
                                Else
                                    ' A Process element without a Class attribute:
                                    ' the parent will be the calling class (nearest parent via FI2GroupField).
                                    FindAndMark(myXEList, myXEClass.SelectSingleNode("ancestor::node()[@FI2GroupField]").Attributes("FI2GroupObject").Value, False)
                                End If
                            End If
                        Next

                    End If

                Next
            Catch ex As Exception
                ' Only the message is passed on, without the inner exception.
                Throw New LanmelixException(ex.Message)
            End Try

            Try
                ' Third step: To collect the document database transfer information.
                For Each myDocXE In xe.SelectNodes("t:Documents/t:Document", xmlNsMgr)

                    ' Reset members
                    sInpAtrName = ""
                    sOutAtrName = ""

                    ' Add the names and keywords to lists.
                    di = New DBConvertedDocumentInfo
                    sDocType = myDocXE.GetAttribute("DocType")
                    ' A Document without DocType is stored under DEF_DOC_TYPE. Two such Documents,
                    ' or two with the same DocType, make the Add below throw. That is reported as
                    ' a document error.
                    If sDocType = "" Then
                        sDocType = DEF_DOC_TYPE
                    End If
                    di.DocType = sDocType

                    ' Collect the attribute names and add keywords to lists.
                    CollectDocAttrs(myDocXE, di, xmlNsMgr, sInpAtrName, sOutAtrName)

                    ' Add new class info entry to collection.
                    m_DBDocInfo.Add(di)
                    docPos = m_DBDocInfo.IndexOf(di)

                    ' Add conversion info to the hash tables.
                    m_DBConvDoc.Add(di.DocType, docPos)
                Next
            Catch ex As Exception
                Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, _
                    sErrDocsMsg, sDocType, sInpAtrName, sOutAtrName), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Determines object.parent for an object that may have children.
        ''' Frankly said, we do not mark the parent, we put a reference to
        ''' ourself (child) to the parent field.
        ''' </summary>
        ''' <param name="xeParent">XmlElement of the parent</param>
        ''' <param name="sChildClassName">classname of the child that may have children</param>
        ''' <remarks></remarks>
        Private Sub FindAndMark(ByVal xeParent As XmlElement, ByVal sChildClassName As String, ByVal fIsOut As Boolean)
            Dim diThis As DBConvertedClassInfo
            Dim diParent As DBConvertedClassInfo
            Dim sParentInput As String = xeParent.GetAttribute("FI2Object")
            Dim sParentOutput As String = xeParent.GetAttribute("DBObject")

            ' Get the parent object.
            ' Set the parent object index.
            If sParentInput.Length <> 0 Then
                diParent = GetDBConvertedClassByInputName(sParentInput)
                CheckForErrorInFindAndMark(diParent, sParentInput)
            Else
                diParent = GetDBConvertedClassByOutputName(sParentOutput)
                CheckForErrorInFindAndMark(diParent, sParentOutput)
            End If

            If fIsOut Then
                diThis = GetDBConvertedClassByOutputName(sChildClassName)
            Else
                diThis = GetDBConvertedClassByInputName(sChildClassName)
            End If
            CheckForErrorInFindAndMark(diThis, sChildClassName)

            ' Mark the parent
            diThis.ParentIndex = diParent.CurrentIndex
        End Sub

        ''' <summary>
        ''' Issue an error message if one of the DBConvertedClassInfo is nothing
        ''' </summary>
        ''' <param name="ci"></param>
        ''' <param name="sInpClsName"></param>
        ''' <remarks></remarks>
        Private Shared Sub CheckForErrorInFindAndMark(ByVal ci As DBConvertedClassInfo, ByVal sInpClsName As String)
            If ci Is Nothing Then
                Throw New LanmelixException("Referenced class '" & sInpClsName & "' not found in DBConfig.")
            End If
        End Sub

        ''' <summary>
        ''' Checks if the TOBISHierarchie is filled correnctly
        ''' </summary>
        ''' <param name="inputClassInfos">ClassInfo of the input schema</param>
        ''' <param name="outputClassInfos">ClassInfo of the output schema</param>
        ''' <returns>String.Empty if the TOBISHierarchie is ok
        ''' otherwise, an error message is returned</returns>
        ''' <remarks>Starts from the leaves of the diffent schemas and checks the TOBISHierarchie up to the root</remarks>
        Public Function CheckTobisHierarchy(ByVal inputClassInfos As ClassInfoCollection, ByVal outputClassInfos As ClassInfoCollection) As String
            ' For each leaf, the input schema is checked before the output schema. The first error
            ' found is returned, and the rest are not checked.
            For Each leaf As DBConvertedClassInfo In GetLeafs()
                Dim msg As String = CheckTOBISHierarchyInClassInfo(inputClassInfos, leaf, True, False)
                If msg <> String.Empty Then
                    Return msg
                End If
                msg = CheckTOBISHierarchyInClassInfo(outputClassInfos, leaf, False, False)
                If msg <> String.Empty Then
                    Return msg
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Gerenated a message if the classInfos hierarchy is not the same as the TOBISHierarchy
        ''' </summary>
        ''' <param name="cis">ClassInfo of which the hierarchy is to be checked</param>
        ''' <param name="dbci">The DBConvertedClass which contains the information about the TOBISHerarchy</param>
        ''' <param name="IsInput">Determins whether the cis is the input or the output schema</param>
        ''' <param name="IsChildInTOBISHierarchy">determins whether we have found the first class which corresponds to the TOBISHierarchy</param>
        ''' <returns>String.Empty if the ClassInfo hierarchy is the same as the TOBISHerarchy, otherwise, an alarm-message</returns>
        ''' <remarks></remarks>
        Private Function CheckTOBISHierarchyInClassInfo(ByVal cis As ClassInfoCollection, ByVal dbci As DBConvertedClassInfo, _
        ByVal IsInput As Boolean, ByVal IsChildInTOBISHierarchy As Boolean) As String

            ' Walks from a leaf up to the root in two phases. While IsChildInTOBISHierarchy is
            ' False, classes with no name in this schema or no TobisClassName are skipped. The
            ' first class that has a TobisClassName switches to the second phase. From then on,
            ' each class must have a TobisClassName until the first one without it, which is taken
            ' as the root. No class above that root may have one. Example, from the leaf upward:
            ' A(T1), B(T2), C(""), D("") passes with C as the root, but A(T1), C(""), D(T3)
            ' returns the error. Reaching the top (dbci is Nothing) ends either phase without an
            ' error.
            If dbci Is Nothing Then
                ' If the dbci is Nothing, we are at the end of the hierarchy-traversing
                ' so we do not have to check the hierarchy
                Return String.Empty
            End If

            Dim Classname As String
            Dim ErrorSchema As String
            If IsInput Then
                Classname = dbci.InputClassName
                ErrorSchema = "Input"
            Else
                Classname = dbci.OutputClassName
                ErrorSchema = "Output"
            End If

            ' An empty name means the class is not mapped in this schema. In the second phase it
            ' is treated as the top of the TOBIS hierarchy.
            If Classname = "" Then
                ' The class does not exist, so we do not have to check the hierarchy.
                If IsChildInTOBISHierarchy Then
                    ' As the dbci does not exist, it's TOBISClassName can not exist.
                    ' So we have reached the top of TOBISHierarchy (the TOBISRoot)
                    Return String.Empty
                End If
            End If

            If Classname = "" AndAlso Not IsChildInTOBISHierarchy Then
                ' if we search for the TOBISRoot, we can only stop if a TOBISClassName exists (IsChildInTOBISHie...)
                ' so proceed traversing
                Return CheckTOBISHierarchyInClassInfo(cis, GetParent(dbci), IsInput, IsChildInTOBISHierarchy)
            End If

            ' cis(Classname) assumes that every mapped class name on the path up to the root is
            ' present in cis.
            If IsChildInTOBISHierarchy Then

                ' if the TOBISClassName of a user attribute (not TOBISClass) exists, this attribute-class and all of
                ' it's parent classes until the TOBISRootClass have to be corresponding to the TOBISHierarchy

                If cis(Classname).TobisClassName <> "" Then
                    ' The class corresponds to the TOBISHierarchy, so proceed checking with its parent.
                    Return CheckTOBISHierarchyInClassInfo(cis, GetParent(dbci), IsInput, True)
                End If

                ' if TOBISClassName is empty, the class does not correspond to the TOBISHierarchy,
                ' so it has to be the TOBISRoot: none of its parent classes may have a TOBISClassName.
                Do While Not GetParent(dbci) Is Nothing
                    ' Once a class without TobisClassName is taken as the root, all of its
                    ' ancestors are checked. The first one with a TobisClassName makes the result
                    ' an error.
                    dbci = GetParent(dbci)
                    If IsInput Then
                        Classname = dbci.InputClassName
                    Else
                        Classname = dbci.OutputClassName
                    End If

                    If cis(Classname).TobisClassName <> "" Then
                        ' a class below has no TOBISClassName although a parent class has one, so the ClassInfo is wrong.
                        Return String.Format(CultureInfo.CurrentCulture, _
                        "Error in TOBIS hierarchy in {0} ClassInfo. One or more classes have no 'TOBISClassName', but it is requested.", ErrorSchema)
                    End If

                Loop

                ' So if we have reached the end without an error ... everything is OK.
                Return String.Empty
            Else
                ' so we are going upwards a restless content tree, so check here if a TOBISClassName exists
                If cis(Classname).TobisClassName <> "" Then
                    ' The first TobisClassName found while still searching starts the second
                    ' phase, beginning with the parent.
                    Return CheckTOBISHierarchyInClassInfo(cis, GetParent(dbci), IsInput, True)
                Else
                    Return CheckTOBISHierarchyInClassInfo(cis, GetParent(dbci), IsInput, False)
                End If
            End If
        End Function


        ''' <summary>
        ''' Returns a list of all leaves in the DBConverInfo elements
        ''' </summary>
        ''' <returns>List of leaves</returns>
        ''' <remarks>A leaf is a DBConvertInfo element which has no children, i.e. no other element has him as parent</remarks>
        Private Function GetLeafs() As ArrayList
            ' Each entry is checked against the whole list, so n classes cost n*n comparisons. For
            ' example, 50 classes take 2,500 ParentIndex checks.
            Dim al As New ArrayList
            ' A leaf is an element that does not have a child. As searching for children
            ' is a little bit expensiv, first create a list of all elements
            ' and then check for existing children.
            For Each dbci As DBConvertedClassInfo In m_DBClassInfo
                If Not IsParent(dbci.CurrentIndex) Then al.Add(dbci)
            Next
            Return al
        End Function

        ''' <summary>
        ''' Determins whether or not the given DBConvertedClassInfo is a parent of another class
        ''' </summary>
        ''' <param name="index">Index of the DBConvertedClassInfo, that is to check</param>
        ''' <returns>True if it is a parent of at least one other Class, false otherwise</returns>
        ''' <remarks></remarks>
        Private Function IsParent(ByVal index As Integer) As Boolean
            For Each dbci As DBConvertedClassInfo In m_DBClassInfo
                ' An entry whose ParentIndex equals its own CurrentIndex counts as its own parent
                ' here, so it is never reported as a leaf.
                If dbci.ParentIndex = index Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the parent of the given DBConvertedClassInfo
        ''' </summary>
        ''' <param name="ciChild">The child class, of which the parent is searched</param>
        ''' <returns>The parent instance if found, nothing otherwise</returns>
        ''' <remarks></remarks>
        Public Function GetParent(ByVal ciChild As DBConvertedClassInfo) As DBConvertedClassInfo
            ' An entry whose ParentIndex equals its own position marks the top. The child's parent
            ' is returned only if that parent does not point to itself; otherwise the child has no
            ' parent.
            If m_DBClassInfo(ciChild.ParentIndex).ParentIndex = ciChild.ParentIndex Then
                Return Nothing
            Else
                Return m_DBClassInfo(ciChild.ParentIndex)
            End If
        End Function

        ''' <summary>
        ''' Fills a DBConvertedClass attribute list with the attributes found in xe
        ''' </summary>
        ''' <param name="xe">The XmlElement, which contains the attributes</param>
        ''' <param name="ci">The DBConvertedClass where the attributes must be added to.</param>
        ''' <param name="nsm">The namespace manager used to collect attribute names out of XPath expressions</param>
        ''' <param name="sInpAtrName">Input attribute name</param>
        ''' <param name="sOutAtrName">Output attribute name</param>
        ''' <remarks>In this method the class member-list of the DBConvertedClass instance ci is filled
        ''' with all attributes found in the given xml (xe).</remarks>
        Private Shared Sub CollectObjAttrs(ByVal xe As XmlElement, ByVal ci As DBConvertedClassInfo, ByVal nsm As Xml.XmlNamespaceManager, ByRef sInpAtrName As String, ByRef sOutAtrName As String, Optional ByVal fIsExport As Boolean = False)
            Dim dbciA As DBConvertedAttributesInfo
            Dim xeAttrib As XmlElement
            Dim ai As Integer
            For Each xeAttrib In xe.SelectNodes("t:Attrib", nsm)
                dbciA = New DBConvertedAttributesInfo
                If fIsExport Then
                    sInpAtrName = UCase(xeAttrib.GetAttribute("FI2Field"))
                    If xeAttrib.HasAttribute("FI2Field") Then
                        xeAttrib.SetAttribute("FI2Field", sInpAtrName)
                    End If
                    sOutAtrName = xeAttrib.GetAttribute("DBField")
                Else
                    sInpAtrName = xeAttrib.GetAttribute("FI2Field")
                    sOutAtrName = UCase(xeAttrib.GetAttribute("DBField"))
                    If xeAttrib.HasAttribute("DBField") Then
                        xeAttrib.SetAttribute("DBField", sOutAtrName)
                    End If
                End If

                dbciA.InputName = sInpAtrName
                dbciA.OutputName = sOutAtrName
                dbciA.IsOptional = (xeAttrib.GetAttribute("Opt") = "1")
                dbciA.IsDBKey = (xeAttrib.GetAttribute("DBKey") = "1")
                dbciA.IsFI2Key = (xeAttrib.GetAttribute("FI2Key") = "1")

                ' Add attributes to list.
                ai = ci.m_attributesList.Add(dbciA)

                ' Add characteristics to hash tables.
                If dbciA.OutputName.Length > 0 AndAlso Not ci.m_outputAttributes.ContainsKey(dbciA.OutputName) Then
                    ci.m_outputAttributes.Add(dbciA.OutputName, ai)

                End If
                If dbciA.InputName.Length > 0 AndAlso Not ci.m_inputAttributes.ContainsKey(dbciA.InputName) Then
                    ci.m_inputAttributes.Add(dbciA.InputName, ai)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Fills a DBConvertedDocument attribute list with the attributes found in xe
        ''' </summary>
        ''' <param name="xe">The XmlElement, which contains the attributes</param>
        ''' <param name="di">The DBConvertedDocument where the attributes must be added to.</param>
        ''' <param name="nsm">The namespace manager used to collect attribute names out of XPath expressions</param>
        ''' <param name="sInpAtrName">Input attribute name</param>
        ''' <param name="sOutAtrName">Output attribute name</param>
        ''' <remarks></remarks>
        Private Sub CollectDocAttrs(ByVal xe As XmlElement, ByVal di As DBConvertedDocumentInfo, _
         ByVal nsm As Xml.XmlNamespaceManager, ByRef sInpAtrName As String, ByRef sOutAtrName As String)

            Dim dbDiA As DBConvertedAttributesInfo
            Dim xeAttrib As XmlElement
            Dim xeAttribSet As XmlElement = Nothing
            Dim ai As Integer
            Dim sAttributeSet As String

            ' Collect the document attributes.
            For Each xeAttrib In xe.SelectNodes("t:Attrib", nsm)
                ' Get names.
                dbDiA = New DBConvertedAttributesInfo
                ' Document field names are used as written. They are not uppercased in either
                ' mode.
                sInpAtrName = xeAttrib.GetAttribute("FI2Field")
                sOutAtrName = xeAttrib.GetAttribute("DBField")

                ' Set values.
                dbDiA.InputName = sInpAtrName
                dbDiA.OutputName = sOutAtrName
                dbDiA.IsOptional = (xeAttrib.GetAttribute("Opt") = "1")

                ' Add entry to attribute list.
                ai = di.m_attributesList.Add(dbDiA)

                ' Add attribute info into the hash tables.
                If dbDiA.OutputName.Length > 0 Then
                    ' Unlike object attributes, document attributes are added without a duplicate
                    ' check. A repeated FI2Field or DBField in one Document, or in its AttribSet,
                    ' throws, and InitDBConvInfo reports it.
                    di.m_outputAttributes.Add(dbDiA.OutputName, ai)
                End If
                If dbDiA.InputName.Length > 0 Then
                    di.m_inputAttributes.Add(dbDiA.InputName, ai)
                End If
            Next

            ' If replacement of positional information is requested,
            ' try it.
            sAttributeSet = xe.GetAttribute("AttribSet")
            If sAttributeSet <> "" Then
                ' The AttribSet is looked up among the siblings of the Document, by Name. Its
                ' attributes are appended after the Document's own attributes. An AttribSet may
                ' itself reference another AttribSet, which is followed the same way.
                xeAttribSet = CType(xe.ParentNode.SelectSingleNode("t:AttribSet[@Name='" & sAttributeSet & "']", nsm), XmlElement)
            End If

            ' If there is an AttributeSet go deeper in search for attributes.
            If Not xeAttribSet Is Nothing Then
                CollectDocAttrs(xeAttribSet, di, nsm, sInpAtrName, sOutAtrName)
            End If

        End Sub

        ''' <summary>
        ''' Compare the information of the DBConv file with the fields of the ClassInfo.
        ''' </summary>
        ''' <param name="inputClassInfos">List of class infos to check.</param>
        ''' <param name="outputClassInfos">List of output class infos to check.</param>
        ''' <param name="message">Error message to be returned if check fails.</param>
        ''' <param name="xmlIdName">Attribute name of the XML_ID field.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Public Function CheckWithClassInfos(ByVal inputClassInfos As ClassInfoCollection, ByVal outputClassInfos As ClassInfoCollection, ByRef message As String, ByVal xmlIdName As String) As Boolean
            ' Check for input class infos.
            If Not CheckWithClassInfo(inputClassInfos, m_DBConvInp, message) Then
                Return False
            End If

            ' Check for output class infos.
            If Not CheckWithClassInfo(outputClassInfos, m_DBConvOut, message) Then
                Return False
            End If

            ' Check if the key fields in ClassInfo exist in cross domain information and in the DBConfig/DocConfig.
            If Not CheckDBConvWithClassInfoForKeyFields(message, inputClassInfos, outputClassInfos, xmlIdName) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Check for key fields in ClassInfo and DBConv if they exist in the IDBLock.
        ''' </summary>
        ''' <param name="sMsg">Return an error message.</param>
        ''' <param name="cisInp">ClassInfo for input objects to check with.</param>
        ''' <param name="cisOut">ClassInfo for output objects to check with.</param>
        ''' <param name="sXMLIDName">Field name of the XMLID which is required in the XML file.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Private Function CheckDBConvWithClassInfoForKeyFields(ByRef sMsg As String, _
            ByVal cisInp As Lanmelix.Base.ClassInfoCollection, ByVal cisOut As Lanmelix.Base.ClassInfoCollection, _
            ByVal sXMLIDName As String) As Boolean

            ' The input schema is checked first. Any failure stops the check before the output
            ' schema.
            If Not CheckDBConvertedInfoForKeyFields(sMsg, cisInp, sXMLIDName, True) Then
                Return False
            End If

            If Not CheckDBConvertedInfoForKeyFields(sMsg, cisOut, sXMLIDName, False) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Compare the information of the DBConv file with the database.
        ''' </summary>
        ''' <param name="classInfos">List of class infos to check.</param>
        ''' <param name="dbConvertedCollection">Hash table to check against.</param>
        ''' <param name="message">Error message to be returned if check fails.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Private Shared Function CheckWithClassInfo(ByVal classInfos As ClassInfoCollection, _
            ByVal dbConvertedCollection As Hashtable, ByRef message As String) As Boolean

            Dim dbClass As DictionaryEntry

            ' Only non-empty names are keys here. ROOT is exempt, compared without regard to case.
            ' Hashtable order is not fixed, so when several classes are missing, which one is
            ' reported can vary.
            For Each dbClass In dbConvertedCollection
                ' The root directory will exist for sure.
                If Not classInfos.Contains(dbClass.Key.ToString) _
                     AndAlso String.Compare(CStr(dbClass.Key), "ROOT", True, CultureInfo.CurrentCulture) <> 0 Then
                    ' Class figures in the cross domain information, but does not 
                    ' exist in the class infos.
                    message = String.Format(CultureInfo.CurrentCulture, "Class '{0}' does not exist in ClassInfo.", dbClass.Key)
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Comparison with the output objects from the DBCOnfig.xml with the HDocDB.
        ''' </summary>
        ''' <param name="message">Return error message if false is returned.</param>
        ''' <param name="htHdocDB">Hash table of the HDocDB objects.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Public Function CheckDBConvertedWithDBForObjects(ByRef message As String, _
            ByVal htHdocDB As Hashtable) As Boolean

            Dim de As DictionaryEntry

            'compare class info information from DBCOnfig and HDoc
            'reminder: m_DBConvOut contains the output classnames
            For Each de In m_DBConvOut
                ' Keys in m_DBConvOut are uppercase in import mode, so htHdocDB must use uppercase
                ' keys for the lookup to succeed.
                If String.Compare(CType(de.Key, String), "ROOT", True, CultureInfo.CurrentCulture) <> 0 Then
                    If Not htHdocDB.Contains(de.Key) Then
                        'object figures in DBCOnfig but does not exist in HDocDB
                        message = String.Format(CultureInfo.CurrentCulture, _
                            "Object '{0}' from DBConfig does not exist in HDocDB.", de.Key)
                        Return False
                    End If
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Check the key fields in the DBConv file against the keys in the HDocDB.
        ''' </summary>
        ''' <param name="htHdocDB">HDocDB to check.</param>
        ''' <param name="message">Error message if check failed.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckDBConvertedClassInfoForKeyFields(ByRef message As String, _
            ByVal htHdocDB As Hashtable) As Boolean

            Dim dbClassInfo As DBConvertedClassInfo
            Dim dbAttrInfo As DBConvertedAttributesInfo

            For Each dbClassInfo In m_DBClassInfo
                For Each dbAttrInfo In dbClassInfo.m_attributesList
                    ' Only the first DBKey attribute of each class is compared with the HDocDB
                    ' primary key. Further key attributes are not checked.
                    If dbAttrInfo.IsDBKey Then      ' Check only key fields.
                        'compare dbconv with hdoc 
                        If Not (htHdocDB(dbClassInfo.OutputClassName) = dbAttrInfo.OutputName) Then
                            'object figures in DBCOnfig but does not exist in HDocDB
                            message = "Key field '{0}' in ObjectClass '{1}' from DBConfig is not the same as primary key in HDocDB."
                            message = String.Format(CultureInfo.CurrentCulture, message, dbAttrInfo.OutputName, dbClassInfo.OutputClassName)
                            Return False
                        End If
                        Exit For
                    End If
                Next
            Next

            Return True
        End Function

        ''' <summary>
        ''' Compare the information of the DBConv file with the database.
        ''' </summary>
        ''' <param name="message">Error message if check failed.</param>
        ''' <param name="htHdocFormFields">Handle to table HDocFormFields.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Public Function CheckDBForFormFields(ByRef message As String, _
            ByVal htHdocFormFields As Hashtable, _
            ByVal xmlIdName As String) As Boolean

            Dim dbClassInfo As DBConvertedClassInfo
            Dim dbAttrInfo As DBConvertedAttributesInfo

            For Each dbClassInfo In m_DBClassInfo
                For Each dbAttrInfo In dbClassInfo.m_attributesList
                    ' Skip Keyfields.
                    If Not dbAttrInfo.IsDBKey And Not dbAttrInfo.IsFI2Key _
                         And dbAttrInfo.OutputName <> xmlIdName _
                         And dbClassInfo.OutputClassName <> "" Then
                        If Not htHdocFormFields(dbClassInfo.OutputClassName).Contains(dbAttrInfo.OutputName) Then
                            'Field figures in DBCOnfig but does not exist in HDoc
                            message = "Field '{0}' in ObjectClass '{1}' from DBConfig does not exist in HDocDB."
                            message = String.Format(CultureInfo.CurrentCulture, _
                                message, dbAttrInfo.OutputName, dbClassInfo.OutputClassName)
                            Return False
                        End If
                    End If
                Next
            Next

            Return True
        End Function

        ''' <summary>
        ''' Compare the information of the DBConv file with the database.
        ''' </summary>
        ''' <param name="htHdocDocFormFields">Hash table for checking HDocDB.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Public Function CheckDBForDocumentFormFields(ByRef message As String, _
            ByVal htHdocDocFormFields As Hashtable) As Boolean

            Dim dbDocInfo As DBConvertedDocumentInfo
            Dim dbAttrInfo As DBConvertedAttributesInfo
            Dim sDocType As String

            For Each dbDocInfo In m_DBDocInfo

                ' The default document type is checked against the "DOCUMENT" field set.
                If dbDocInfo.DocType = DEF_DOC_TYPE Then
                    sDocType = "DOCUMENT"
                Else
                    sDocType = UCase(dbDocInfo.DocType)
                End If

                For Each dbAttrInfo In dbDocInfo.m_attributesList
                    Try

                        ' A field passes if it exists in the general DOCUMENT set or in the set of
                        ' its own document type.
                        If Not htHdocDocFormFields("DOCUMENT").Contains(dbAttrInfo.OutputName) _
                            AndAlso Not htHdocDocFormFields(UCase(sDocType)).Contains(dbAttrInfo.OutputName) Then

                            'Field figures in DBCOnfig but does not exist in HDoc
                            message = "Field '{0}' in Document Type '{1}' from DBConfig does not exist in HDocDB."
                            message = String.Format(CultureInfo.CurrentCulture, _
                            message, dbAttrInfo.OutputName, sDocType)

                            Return False

                        End If

                    Catch ex As Exception When TypeOf ex Is ApplicationException OrElse TypeOf ex Is NullReferenceException
                        message = String.Format(CultureInfo.CurrentCulture, _
                        "There is no Document Type '{0}' in HDocDB.", sDocType)
                        Return False

                    End Try
                Next
            Next

            Return True
        End Function


        ''' <summary>
        ''' Check if the key fields in ClassInfo exist in cross domain information.
        ''' </summary>
        ''' <param name="message">Return an error message.</param>
        ''' <param name="classInfos">ClassInfo for input or output objects to check with.</param>
        ''' <param name="xmlIdName">Field name of the XMLID which is required in the XML file.</param>
        ''' <param name="isInput">True = classInfos is for input objects.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Public Function CheckDBConvertedInfoForKeyFields(ByRef message As String, _
            ByVal classInfos As ClassInfoCollection, _
            ByVal xmlIdName As String, _
            ByVal isInput As Boolean) As Boolean

            Dim dbClassInfo As DBConvertedClassInfo
            Dim dbAttrInfo As DBConvertedAttributesInfo

            For Each dbClassInfo In m_DBClassInfo
                ' Check only the initial attributes of the DBConv-file.
                For Each dbAttrInfo In dbClassInfo.m_attributesList
                    ' Input checks use FI2Key and the input names. Output checks use DBKey and the
                    ' output names.
                    If isInput Then
                        ' Input ClassInfo: The related field is taken from the FI2Key.
                        If Not CompareKeys(dbAttrInfo.IsFI2Key, _
                            dbClassInfo.InputClassName, dbAttrInfo.InputName, _
                            classInfos, xmlIdName, message) Then

                            Return False
                        End If
                    Else
                        ' Output ClassInfo: The related field is taken from the DBKey.
                        If Not CompareKeys(dbAttrInfo.IsDBKey, _
                            dbClassInfo.OutputClassName, dbAttrInfo.OutputName, _
                            classInfos, xmlIdName, message) Then

                            Return False
                        End If
                    End If

                Next

                ' Finally: It is possible to have further information in the DocConfig.
                ' In this case, the DB view contains a guid field name in the ClassInfo,
                ' which is not listed as value in the DBConv file. As the related class
                ' is listed there, it should be consequent that there is also a mapping
                ' available for the guid field name.
                message = "GUID field '{0}' in ObjectClass '{1}' from ClassInfo does not exist in DBConfig."

                If isInput Then

                    ' The ClassInfo may also not have the related class. So have a leap over these cases.
                    If classInfos.Contains(dbClassInfo.InputClassName) Then

                        If Not IsGuidFieldNameInDBConfig(classInfos(dbClassInfo.InputClassName).GlobalIdFieldName, _
                            dbClassInfo.m_attributesList, isInput) Then

                            message = String.Format(CultureInfo.CurrentCulture, _
                                message, classInfos(dbClassInfo.InputClassName).GlobalIdFieldName, _
                                dbClassInfo.InputClassName)
                            Return False
                        End If

                    End If

                Else

                    ' The ClassInfo may also not have the related class. So have a leap over these cases.
                    If classInfos.Contains(dbClassInfo.OutputClassName) Then

                        If Not IsGuidFieldNameInDBConfig(classInfos(dbClassInfo.OutputClassName).GlobalIdFieldName, _
                            dbClassInfo.m_attributesList, isInput) Then

                            message = String.Format(CultureInfo.CurrentCulture, _
                                message, classInfos(dbClassInfo.OutputClassName).GlobalIdFieldName, _
                                dbClassInfo.OutputClassName)
                            Return False
                        End If

                    End If

                End If

            Next

            Return True
        End Function

        ''' <summary>
        ''' Check if key is the same then the sXMLIDName.
        ''' </summary>
        ''' <param name="IsKey">Key to check.</param>
        ''' <param name="sClassName">Name of the class to check against.</param>
        ''' <param name="sAttribName">Name of the attribute to check against.</param>
        ''' <param name="cis">ClassInfo to check with.</param>
        ''' <param name="sXMLIDName">XMLID name to excludef from check.</param>
        ''' <param name="sMsg">Return an error message.</param>
        ''' <returns>True | False</returns>
        ''' <remarks></remarks>
        Private Shared Function CompareKeys(ByVal IsKey As Boolean, _
            ByVal sClassName As String, ByVal sAttribName As String, _
            ByVal cis As Lanmelix.Base.ClassInfoCollection, _
            ByVal sXMLIDName As String, ByRef sMsg As String) As Boolean

            ' The XML ID field is exempt. Every other key attribute must be listed in the
            ' IdBlockFields of its class, and that class must exist in cis.
            If IsKey And Not sAttribName = sXMLIDName Then
                If Not cis.Item(sClassName).IdBlockFields.Contains(sAttribName) Then
                    sMsg = String.Format(CultureInfo.CurrentCulture, "Key field '{0}' in ObjectClass '{1}' from DBConfig does not exist in IDBlock in ClassInfo.", sAttribName, sClassName)
                    Return False
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Checks if the guidFieldName from the ClassInfo.GlobalId field mapps to an
        ''' existing attribute in the DBConfig.
        ''' </summary>
        ''' <param name="guidFieldName">The ClassInfo.GlobalId name, which should be checked against the DBConfig</param>
        ''' <param name="attributes"></param>
        ''' <param name="isInput"></param>
        ''' <returns>True if the name mapps to an attribute in the DBConfig or if the fieldname is empty</returns>
        ''' <remarks></remarks>
        Private Shared Function IsGuidFieldNameInDBConfig(ByVal guidFieldName As String, _
            ByVal attributes As ArrayList, _
            ByVal isInput As Boolean) As Boolean

            ' An empty GUID field name counts as found, since there is nothing to map.
            If guidFieldName = "" Then Return True
            ' Be aware: We walk threw the attribute list on the input schema.
            For Each attribute As DBConvertedAttributesInfo In attributes

                ' Only the name of the checked side is compared: InputName for the input schema,
                ' OutputName for the output schema.
                If isInput Then
                    If attribute.InputName <> guidFieldName Then Continue For

                    Return True
                ElseIf attribute.OutputName = guidFieldName Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Return the tobis root class of the given ClassInfo.
        ''' </summary>
        ''' <param name="convertedClassInfo">The Data table info (or nothing), the mapping is done with.</param>
        ''' <param name="classInfos">The current classinfo of the mapping given above.</param>
        ''' <returns>The output object class name of the root, e.g. Neu (realty property) or kon0 (account structure), not USER.</returns>
        ''' <remarks>Based on DBConvertedInfo.m_DBClassInfo, find a leaf, 
        ''' i.e. a child without any other objects sitting on it.
        ''' Climb upwards to root (if any parent object)</remarks>
        Public Function GetTobisRootClass(ByVal convertedClassInfo As DBConvertedClassInfo, _
                 ByVal classInfos As ClassInfoCollection) As String

            Dim parent As DBConvertedClassInfo

            If convertedClassInfo Is Nothing Then
                ' With no start class, the first leaf in list order is used. This is the first
                ' leaf in configuration order. An empty class list makes Item(0) throw
                ' ArgumentOutOfRangeException.
                convertedClassInfo = CType(GetLeafs.Item(0), DBConvertedClassInfo)
            End If

            ' Proceed with the parent of this object if it has one.
            parent = GetParent(convertedClassInfo)

            ' The climb goes up only while the parent has a TobisClassName, and the last class
            ' reached is returned. Example: leaf USER under Neu, where Neu has a TobisClassName
            ' and no parent, returns "Neu". parent.OutputClassName must exist in classInfos.
            If Not parent Is Nothing AndAlso classInfos(parent.OutputClassName).TobisClassName <> "" Then
                Return GetTobisRootClass(parent, classInfos)
            End If

            Return convertedClassInfo.OutputClassName

        End Function

#End Region

    End Class

End Namespace
