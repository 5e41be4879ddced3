''' <summary>
''' A log row clicked in LogControl: the XML id of its object and the row's index.
''' </summary>
Public Class SelectRowEventArgs
    Inherits EventArgs

    Private m_sXmlId As String
    Private m_iRow As Integer

    Public Sub New(ByVal xmlId As String, ByVal row As Integer)
        m_sXmlId = xmlId
        m_iRow = row
    End Sub

    Public ReadOnly Property XmlId() As String
        Get
            Return m_sXmlId
        End Get
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return m_iRow
        End Get
    End Property
End Class
