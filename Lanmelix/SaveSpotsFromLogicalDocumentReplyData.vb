''' <summary>
''' The answer of Spots.SaveSpotsFromLogicalDocument: the drawing the logical document is attached
''' to (background), the .TVD file the spots were saved to (overlay), and whether saving worked.
''' </summary>
Public Class SaveSpotsFromLogicalDocumentReplyData
    Private m_sBackgroundPath As String
    Private m_sOverlayPath As String
    Private m_fResult As Boolean

    Public Sub New(ByVal backgroundPath As String, ByVal overlayPath As String, ByVal result As Boolean)
        m_sBackgroundPath = backgroundPath
        m_sOverlayPath = overlayPath
        m_fResult = result
    End Sub

    Public ReadOnly Property BackgroundPath() As String
        Get
            Return m_sBackgroundPath
        End Get
    End Property

    Public ReadOnly Property OverlayPath() As String
        Get
            Return m_sOverlayPath
        End Get
    End Property

    Public ReadOnly Property Result() As Boolean
        Get
            Return m_fResult
        End Get
    End Property
End Class
