'=============================================================================
'Represents structures which holds the data
'necessery for class processing (gathering information from each class
'as registry key description, etc)
'=============================================================================

Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.IO

Namespace Base

    Public Class ClassInfo

        Private m_ClassName As String
        Private m_TobisClassName As String
        Private m_ClassDescription As String 'for example "Person" for PER
        Private m_TobisClassId As Integer 'Actual TOBIS-classID
        Private m_GlobalIdFieldName As String 'Name of the field with TOBIS-global object id (for ex., PersonId or GlobalDocId)
        Private m_DescriptionFieldName As String ' nawe of field which shall be used 
        ' in all straitforward processing with describing fields
        Private m_IdBlockFields As IDictionary 'Name and sources for fields from id-block of the class

        Public ReadOnly Property IdBlockFields() As IDictionary
            Get
                Return m_IdBlockFields

            End Get
        End Property

        Public Property DescriptionFieldName() As String
            Get
                Return m_DescriptionFieldName
            End Get
            Set(ByVal Value As String)
                m_DescriptionFieldName = Value
            End Set
        End Property


        Public Property GlobalIdFieldName() As String
            Get
                Return m_GlobalIdFieldName
            End Get

            Set(ByVal Value As String)
                m_GlobalIdFieldName = Value
            End Set
        End Property

        Public Property TobisClassId() As Integer
            Get
                Return m_TobisClassId
            End Get
            Set(ByVal Value As Integer)
                m_TobisClassId = Value
            End Set
        End Property


        Public Property ClassDescription() As String
            Get
                Return m_ClassDescription
            End Get
            Set(ByVal Value As String)
                m_ClassDescription = Value
            End Set
        End Property


        'Name of the class assosiated with the TOBIS class,
        'for example "LanmelixPerson" (with Public TOBIS class is PER
        ' and for "LanmelixOrg" - ORG
        Public Property TobisClassName() As String
            Get

                Return m_TobisClassName
            End Get

            Set(ByVal Value As String)
                m_TobisClassName = Value
            End Set
        End Property


        Public Property ClassName() As String
            Get
                Return m_ClassName
            End Get
            Set(ByVal Value As String)
                m_ClassName = Value
            End Set
        End Property


        Public Sub New()
            MyBase.New()
        End Sub


        'Copy constructor
        Public Sub New(ByVal classInfo As ClassInfo)
            MyBase.New()
            ClassName = classInfo.ClassName
            TobisClassName = classInfo.TobisClassName
            ClassDescription = classInfo.ClassDescription
            TobisClassId = classInfo.TobisClassId
            GlobalIdFieldName = classInfo.GlobalIdFieldName
            DescriptionFieldName = classInfo.DescriptionFieldName

            ' Hashtable containing field names and sources
            If Not (classInfo.IdBlockFields Is Nothing) Then
                SetIdBlockFieldsCollection(New Hashtable)
                For Each field As DictionaryEntry In classInfo.IdBlockFields
                    IdBlockFields.Add(field.Key, field.Value)
                Next
            End If

        End Sub

        ' Hashtable containing field names and sources
        Public Sub SetIdBlockFieldsCollection(ByVal idBlocks As Hashtable)
            m_IdBlockFields = idBlocks
        End Sub

    End Class

    '****************************************************************************************

    Public NotInheritable Class ClassInfoCollection

        Inherits Collection(Of ClassInfo)

        ' Domain from class information.
        Private m_tobisDomain As String = ""

        Public Sub New()
            MyBase.New()
            'If no xmlElement is specified, read standard config (xml) File.
            InitClassInfos(Nothing)
        End Sub

        Public Sub New(ByVal xmlElement As XmlElement)
            MyBase.New()
            'If no xmlElement is specified, read standard config (xml) File.
            InitClassInfos(xmlElement)
        End Sub

        ''' <summary>
        ''' Entries are copied one by one with the ClassInfo copy constructor. TobisDomain is not
        ''' carried over and reads as "" here.
        ''' </summary>
        Public Sub New(ByVal classInfos As ClassInfoCollection)
            MyBase.New()
            For Each clsInfo As ClassInfo In classInfos
                Add(New ClassInfo(clsInfo))
            Next
        End Sub

        ''' <summary>
        ''' Not used, kept for backward compatibility only.
        ''' </summary>
        Public Sub Init()
            InitClassInfos(Nothing)
        End Sub

        ''' <summary>
        ''' Not used, kept for backward compatibility only.
        ''' </summary>
        Public Sub Init(ByVal xmlElement As XmlElement)

            InitClassInfos(xmlElement)

        End Sub

        ''' <summary>
        ''' Appends to the entries already present, so a second Init adds every class again. If an
        ''' exception is thrown, the classes added before it stay in the collection.
        ''' </summary>
        Private Sub InitClassInfos(ByVal xmlElement As XmlElement)

            Dim tobisClassNameExists As Boolean = False
            Dim classInfoLinks As Hashtable
            Dim clsInfo As ClassInfo
            Dim clsInfoConfDoc As XmlDocument
            Dim idBlockNode As XmlElement
            Dim xmlClassDescription As XmlElement
            Dim idBlockFieldSource As String

            'Analyze XML and construct ClassInfoCollection
            'which is used as an argument for the ...-processing

            If xmlElement Is Nothing Then
                'Load default configuration if no element is specified.
                Try
                    ' Only XmlException is turned into a LanmelixException, and the original is not
                    ' attached. Other exceptions propagate unchanged.
                    clsInfoConfDoc = Misc.SafeLoadXml(Path.Combine( _
                        Path.GetDirectoryName(GetType(ClassInfoCollection).Assembly.Location), _
                        "HDocClassInfo.xml"))
                Catch ex As XmlException
                    Throw New LanmelixException("InitClassInfos failed (load XML)")
                End Try
                ' SelectSingleNode returns Nothing when the document has no top-level 'ClassInfos'
                ' element.
                xmlElement = DirectCast(clsInfoConfDoc.SelectSingleNode("ClassInfos"), XmlElement)
            End If

            ' evaluate 'TOBISDomain' attribute of 'ClassInfos' element.
            m_tobisDomain = xmlElement.GetAttribute("TOBISDomain")

            ' GetAttribute returns "" for a missing attribute, so a missing and an empty attribute
            ' are both rejected.
            If m_tobisDomain.Length = 0 Then
                Throw New LanmelixException( _
                    "InitClassInfos failed: 'ClassInfos' element has no 'TOBISDomain' attribute.")
            End If

            For Each xmlElem As XmlElement In xmlElement.SelectNodes("ClassInfo")

                clsInfo = New ClassInfo()

                With clsInfo
                    ' ClassName, TOBISClassName, GlobalIDFieldName and DescrFieldName must each be
                    ' present as child elements. ClassDescription is optional and falls back to
                    ' ClassName.
                    .ClassName = xmlElem.SelectSingleNode("ClassName").InnerText
                    ' Fetch actual TOBIS classname (for "PersonDoc" value of classname is "PER")
                    .TobisClassName = xmlElem.SelectSingleNode("TOBISClassName").InnerText
                    ' This flag is kept over all classes and checked after the loop.
                    If .TobisClassName <> "" Then tobisClassNameExists = True

                    .GlobalIdFieldName = xmlElem.SelectSingleNode("GlobalIDFieldName").InnerText
                    If (.TobisClassName <> "") And (.GlobalIdFieldName = "") Then
                        Throw New LanmelixException( _
                           "InitClassInfos failed: 'TOBISClassName' requires 'GlobalIDFieldName'")
                    End If

                    .DescriptionFieldName = xmlElem.SelectSingleNode("DescrFieldName").InnerText

                    xmlClassDescription = DirectCast( _
                        xmlElem.SelectSingleNode("ClassDescription"), XmlElement)

                    If xmlClassDescription Is Nothing Then
                        .ClassDescription = .ClassName
                    Else
                        .ClassDescription = xmlClassDescription.InnerText
                    End If

                    ' build IdBlockFields hashtable.
                    classInfoLinks = New Hashtable()

                    For Each idBlockNode In xmlElem.SelectNodes("IDBlockFields/Field")

                        idBlockFieldSource = idBlockNode.GetAttribute("Source")

                        ' An id-block field without a Source, or with an empty one, gets ".".
                        If idBlockFieldSource.Length = 0 Then
                            idBlockFieldSource = "."
                        End If

                        ' The field name is the key. A name repeated within one class makes
                        ' Hashtable.Add throw ArgumentException.
                        classInfoLinks.Add(idBlockNode.InnerText, idBlockFieldSource)

                    Next

                    .SetIdBlockFieldsCollection(classInfoLinks)

                End With

                Add(clsInfo)

            Next

            ' Also fails when the element holds no ClassInfo children.
            If Not tobisClassNameExists Then
                Throw New LanmelixException( _
                "InitClassInfos failed: At least one class have to own 'TOBISClassName'")
            End If

        End Sub

        'Makes the sequence for the parameters classinfos in upper case letters

        'This Sub looks redundant, but without it does not work with
        'system.xml 1.4.3705.0 (due bug in the library)
        Public Sub FixClassInfo()

            Dim classInfoArray As New ArrayList
            Dim classInfoLinks As Hashtable

            Dim clsInfo As ClassInfo

            ' Upper-cases ClassName, DescriptionFieldName, GlobalIdFieldName and the id-block
            ' keys; the sources keep their case. UCase follows the current culture. After this,
            ' Item(String) only matches upper-case names. Two keys differing only in case make Add
            ' throw, and IdBlockFields must not be Nothing.
            For Each clsInfo In Me
                classInfoLinks = New Hashtable
                clsInfo.DescriptionFieldName = UCase(clsInfo.DescriptionFieldName)
                clsInfo.GlobalIdFieldName = UCase(clsInfo.GlobalIdFieldName)
                For Each link As DictionaryEntry In clsInfo.IdBlockFields
                    classInfoLinks.Add(UCase(link.Key), link.Value)
                Next
                clsInfo.SetIdBlockFieldsCollection(classInfoLinks)
                clsInfo.ClassName = UCase(clsInfo.ClassName)
                classInfoArray.Add(clsInfo)
            Next
            ' The same objects are added again in their former order.
            Clear()

            For Each clsInfo In classInfoArray
                Add(clsInfo)
            Next

        End Sub

        ''' <summary>
        ''' Every entry whose TobisClassName matches exactly gets the id. No match changes nothing.
        ''' </summary>
        Public Sub SetClassId(ByVal tobisClassName As String, _
                              ByVal tobisClassId As Integer)

            For Each ClsInf As ClassInfo In Me
                If ClsInf.TobisClassName = tobisClassName Then ClsInf.TobisClassId = tobisClassId

            Next

        End Sub

        ''' <summary>
        ''' This hides the positional indexer of Collection(Of T): coll(0) searches by TobisClassId,
        ''' not by position. An unset TobisClassId is 0, so Item(0) returns the first entry whose id
        ''' was never set.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal classId As Integer) As ClassInfo

            Get

                For Each ClsInf As ClassInfo In Me
                    If ClsInf.TobisClassId = classId Then Return ClsInf

                Next

                Return Nothing

            End Get

        End Property

        ''' <summary>
        ''' Exact, case-sensitive match; the first hit wins.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal className As String) As ClassInfo

            Get

                For Each ClsInf As ClassInfo In Me
                    If ClsInf.ClassName = className Then Return ClsInf

                Next

                Return Nothing

            End Get

        End Property

        Public ReadOnly Property TobisDomain() As String
            Get
                Return m_tobisDomain
            End Get
        End Property

        ''' <summary>
        ''' Unlike Item(String), this compares without case, using the current culture.
        ''' </summary>
        Public Overloads Function Contains(ByVal key As String) As Boolean
            For Each ClsInf As ClassInfo In Me
                If String.Compare(ClsInf.ClassName, key, _
                        True, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    Return True
                End If

            Next
            Return False

        End Function

    End Class   'ClassInfoCollection

End Namespace   'Torvirio.Lanmelix.Base
