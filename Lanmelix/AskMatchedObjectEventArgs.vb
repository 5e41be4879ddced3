''' <summary>
''' MatchingNode.AskMatchObj: several database objects fit an input object by its match fields. The
''' handler picks one of ObjectsFoundInHdocDB (DalriLio HObjects) for XmlInputHobject.
''' </summary>
Public Class AskMatchedObjectEventArgs
    Inherits EventArgs

    Private m_alFound As ArrayList
    Private m_sClassName As String
    Private m_xeInputHobject As System.Xml.XmlElement
    Private m_sIdFieldName As String
    Private m_alMatched As ArrayList

    Public Sub New(ByVal objectsFoundInHdocDB As ArrayList, ByVal className As String, _
                   ByVal xmlInputHobject As System.Xml.XmlElement, ByVal idFieldName As String, _
                   ByVal matchedList As ArrayList)
        m_alFound = objectsFoundInHdocDB
        m_sClassName = className
        m_xeInputHobject = xmlInputHobject
        m_sIdFieldName = idFieldName
        m_alMatched = matchedList
    End Sub

    Public ReadOnly Property ObjectsFoundInHdocDB() As ArrayList
        Get
            Return m_alFound
        End Get
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return m_sClassName
        End Get
    End Property

    Public ReadOnly Property XmlInputHobject() As System.Xml.XmlElement
        Get
            Return m_xeInputHobject
        End Get
    End Property

    Public ReadOnly Property IdFieldName() As String
        Get
            Return m_sIdFieldName
        End Get
    End Property

    ''' <summary>
    ''' The names of the fields the objects were matched by.
    ''' </summary>
    Public ReadOnly Property MatchedList() As ArrayList
        Get
            Return m_alMatched
        End Get
    End Property
End Class
