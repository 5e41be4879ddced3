Namespace Base
    ''' <summary>
    ''' The answer of a schema validation: Result False with the message that says why.
    ''' </summary>
    Public Class ValidateReplyData
        Private m_fResult As Boolean = True
        Private m_sValidationMessage As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String, ByVal result As Boolean)
            m_sValidationMessage = message
            m_fResult = result
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Return m_fResult
            End Get
        End Property

        Public ReadOnly Property ValidationMessage() As String
            Get
                Return m_sValidationMessage
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The answer of Misc.ValidateConfigFiles: which kind of file named in the configuration failed,
    ''' and why.
    ''' </summary>
    Public Class ValidateConfigFilesReplyData
        Private m_Result As ValidateConfigFilesResult = ValidateConfigFilesResult.ValidationOk
        Private m_sValidationMessage As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String, ByVal result As ValidateConfigFilesResult)
            m_sValidationMessage = message
            m_Result = result
        End Sub

        Public ReadOnly Property Result() As ValidateConfigFilesResult
            Get
                Return m_Result
            End Get
        End Property

        Public ReadOnly Property ValidationMessage() As String
            Get
                Return m_sValidationMessage
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The key values of an HObject by key field name, and the names of the key fields that have no
    ''' value (Nothing while all have one).
    ''' </summary>
    Public Class GetKeyValuesReplyData
        Private m_cResult As Collection
        Private m_alErrorFields As ArrayList

        Public ReadOnly Property Result() As Collection
            Get
                Return m_cResult
            End Get
        End Property

        Public Sub SetResult(ByVal result As Collection)
            m_cResult = result
        End Sub

        Public ReadOnly Property ErrorFieldsArray() As ArrayList
            Get
                Return m_alErrorFields
            End Get
        End Property

        Public Sub SetErrorFieldsArray(ByVal errorFields As ArrayList)
            m_alErrorFields = errorFields
        End Sub
    End Class

    ''' <summary>
    ''' The program's command line as the context document holds it: the value of each argument by
    ''' its name (case-sensitive), the directory the program was started in, and the count.
    ''' </summary>
    Public Class CommandLineArgumentsInContextReplyData
        Private m_htResult As New Hashtable()
        Private m_sCurrentDirectory As String = String.Empty
        Private m_iCount As Integer

        Public ReadOnly Property Result() As Hashtable
            Get
                Return m_htResult
            End Get
        End Property

        Public Property CurrentDirectory() As String
            Get
                Return m_sCurrentDirectory
            End Get
            Set(ByVal value As String)
                m_sCurrentDirectory = value
            End Set
        End Property

        Public Property Count() As Integer
            Get
                Return m_iCount
            End Get
            Set(ByVal value As Integer)
                m_iCount = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A class and attribute name on the other side of the cross-domain conversion.
    ''' </summary>
    Public Class ObjectAttributeReplyData
        Private m_sObjectClassName As String = String.Empty
        Private m_sObjectAttributeName As String = String.Empty

        Public Property ObjectClassName() As String
            Get
                Return m_sObjectClassName
            End Get
            Set(ByVal value As String)
                m_sObjectClassName = value
            End Set
        End Property

        Public Property ObjectAttributeName() As String
            Get
                Return m_sObjectAttributeName
            End Get
            Set(ByVal value As String)
                m_sObjectAttributeName = value
            End Set
        End Property
    End Class
End Namespace
