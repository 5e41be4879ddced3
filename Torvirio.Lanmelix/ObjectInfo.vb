''' <summary>
''' The object an export from HyperDoc starts at: its class (object type) and one key field with
''' its value. The type name "Root" means the root of the hierarchy.
''' </summary>
Public Class ObjectInfo
    Private m_sObjTypeName As String
    Private m_sKeyFieldName As String
    Private m_sKeyFieldValue As String

    Public Sub New(ByVal objTypeName As String, ByVal keyFieldName As String, ByVal keyFieldValue As String)
        m_sObjTypeName = objTypeName
        m_sKeyFieldName = keyFieldName
        m_sKeyFieldValue = keyFieldValue
    End Sub

    Public ReadOnly Property ObjTypeName() As String
        Get
            Return m_sObjTypeName
        End Get
    End Property

    Public ReadOnly Property KeyFieldName() As String
        Get
            Return m_sKeyFieldName
        End Get
    End Property

    Public ReadOnly Property KeyFieldValue() As String
        Get
            Return m_sKeyFieldValue
        End Get
    End Property
End Class
