''' <summary>
''' Where a SpotView looks: the centre as fractions of the scroll ranges, and the zoom factor.
''' </summary>
Public Class ViewParameters
    Private m_dVerticalPosition As Double
    Private m_dHorizontalPosition As Double
    Private m_dZoom As Double

    ''' <summary>
    ''' Vertical comes before horizontal, so New ViewParameters(0.25, 0.75, 2) stores 0.25 as
    ''' VerticalPosition, 0.75 as HorizontalPosition and 2 as Zoom.
    ''' </summary>
    Public Sub New(ByVal verticalPosition As Double, ByVal horizontalPosition As Double, ByVal zoom As Double)
        m_dVerticalPosition = verticalPosition
        m_dHorizontalPosition = horizontalPosition
        m_dZoom = zoom
    End Sub

    ''' <summary>
    ''' Each setter stores its value unchanged, with no clamping or check, so any Double passed in
    ''' is what a SpotView reads back.
    ''' </summary>
    Public Property VerticalPosition() As Double
        Get
            Return m_dVerticalPosition
        End Get
        Set(ByVal value As Double)
            m_dVerticalPosition = value
        End Set
    End Property

    Public Property HorizontalPosition() As Double
        Get
            Return m_dHorizontalPosition
        End Get
        Set(ByVal value As Double)
            m_dHorizontalPosition = value
        End Set
    End Property

    Public Property Zoom() As Double
        Get
            Return m_dZoom
        End Get
        Set(ByVal value As Double)
            m_dZoom = value
        End Set
    End Property
End Class
