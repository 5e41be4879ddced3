''' <summary>
''' Where an object of the domains check stands with TOBIS.
''' </summary>
Public Enum Status
    Unknown
    Erroneous
    NotRegistered
    Registered
    Skipped
End Enum

''' <summary>
''' The faults of an erroneous object, as bits, so that IsError can test several at once.
''' </summary>
<Flags()> Public Enum ErrorMasks
    IncompleteIdBlock = 1
    NonUniqueIdBlock = 2
    BadGuid = 4
    BadIdBlock = 8
    NonUniqGuid = 16
End Enum

''' <summary>
''' One object of the domains check: its class, GUID, XML id, element and ID block values, its
''' status and faults, and what TOBIS knows of it.
''' </summary>
Public Class HobjectInfo
    Private m_sClassName As String
    Private m_sGuid As String
    Private m_sXmlId As String
    Private m_xeHobject As System.Xml.XmlElement
    Private m_cIdBlock As Collection
    Private m_Status As Status
    Private m_iErrorNumber As Integer
    Private m_fFixInTobis As Boolean
    Private m_sTobisGuid As String = ""
    Private m_xeTobisIdBlock As System.Xml.XmlElement

    Public Sub New(ByVal className As String, ByVal guid As String, ByVal xmlId As String, _
                   ByVal xmlHobject As System.Xml.XmlElement, ByVal idBlockValues As Collection, _
                   ByVal objectStatus As Status, ByVal errorNumber As Integer, ByVal fixInTobis As Boolean)
        m_sClassName = className
        m_sGuid = guid
        m_sXmlId = xmlId
        m_xeHobject = xmlHobject
        m_cIdBlock = idBlockValues
        m_Status = objectStatus
        m_iErrorNumber = errorNumber
        m_fFixInTobis = fixInTobis
    End Sub

    Public ReadOnly Property ClassName() As String
        Get
            Return m_sClassName
        End Get
    End Property

    Public Property Guid() As String
        Get
            Return m_sGuid
        End Get
        Set(ByVal value As String)
            m_sGuid = value
        End Set
    End Property

    Public ReadOnly Property XmlId() As String
        Get
            Return m_sXmlId
        End Get
    End Property

    Public ReadOnly Property XmlHobject() As System.Xml.XmlElement
        Get
            Return m_xeHobject
        End Get
    End Property

    ''' <summary>
    ''' The ID block values by field name (Nothing when the block is incomplete).
    ''' </summary>
    Public ReadOnly Property IdBlockValuesCollection() As Collection
        Get
            Return m_cIdBlock
        End Get
    End Property

    Public Sub SetIdBlockCollection(ByVal idBlockValues As Collection)
        m_cIdBlock = idBlockValues
    End Sub

    Public Property Status() As Status
        Get
            Return m_Status
        End Get
        Set(ByVal value As Status)
            m_Status = value
        End Set
    End Property

    Public Property ErrorNumber() As Integer
        Get
            Return m_iErrorNumber
        End Get
        Set(ByVal value As Integer)
            m_iErrorNumber = value
        End Set
    End Property

    ''' <summary>
    ''' True when the object has any of the faults in mask.
    ''' </summary>
    Public Function IsError(ByVal mask As ErrorMasks) As Boolean
        Return (m_iErrorNumber And mask) <> 0
    End Function

    Public Property FixInTobis() As Boolean
        Get
            Return m_fFixInTobis
        End Get
        Set(ByVal value As Boolean)
            m_fFixInTobis = value
        End Set
    End Property

    Public Property TobisGuid() As String
        Get
            Return m_sTobisGuid
        End Get
        Set(ByVal value As String)
            m_sTobisGuid = value
        End Set
    End Property

    ''' <summary>
    ''' The ID block TOBIS holds for the object's GUID.
    ''' </summary>
    Public Property TobisIdBlock() As System.Xml.XmlElement
        Get
            Return m_xeTobisIdBlock
        End Get
        Set(ByVal value As System.Xml.XmlElement)
            m_xeTobisIdBlock = value
        End Set
    End Property
End Class
