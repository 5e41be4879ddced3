Namespace Base
    ''' <summary>
    ''' A user name and password for HyperDoc or TOBIS. Result False means that no credentials were
    ''' found, so the user must be asked (PasswordMode "ask").
    ''' </summary>
    Public Class LanmelixCredentials
        Private m_sUserName As String = String.Empty
        Private m_sPassword As String = String.Empty
        Private m_fResult As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal result As Boolean)
            m_fResult = result
        End Sub

        Public Sub New(ByVal userName As String, ByVal password As String)
            m_sUserName = userName
            m_sPassword = password
            m_fResult = True
        End Sub

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal value As String)
                m_sUserName = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal value As String)
                m_sPassword = value
            End Set
        End Property

        Public Property Result() As Boolean
            Get
                Return m_fResult
            End Get
            Set(ByVal value As Boolean)
                m_fResult = value
            End Set
        End Property
    End Class
End Namespace
