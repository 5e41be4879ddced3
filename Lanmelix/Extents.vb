''' <summary>
''' The drawing area a SpotView shows, in drawing units. SpotView widens it in place.
''' </summary>
Public Class Extents
    ''' <summary>
    ''' The four bounds are stored independently; nothing keeps Xmin at or below Xmax, or Ymin at or
    ''' below Ymax.
    ''' </summary>
    Private m_dXmin, m_dYmin, m_dXmax, m_dYmax As Double

    ''' <summary>
    ''' Arguments come as corners, lower then upper: New(0, 0, 100, 50) spans x from 0 to 100 and y
    ''' from 0 to 50.
    ''' </summary>
    Public Sub New(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double)
        m_dXmin = xmin
        m_dYmin = ymin
        m_dXmax = xmax
        m_dYmax = ymax
    End Sub

    ''' <summary>
    ''' Each setter changes one bound alone, which lets the area be widened in place.
    ''' </summary>
    Public Property Xmin() As Double
        Get
            Return m_dXmin
        End Get
        Set(ByVal value As Double)
            m_dXmin = value
        End Set
    End Property

    Public Property Ymin() As Double
        Get
            Return m_dYmin
        End Get
        Set(ByVal value As Double)
            m_dYmin = value
        End Set
    End Property

    Public Property Xmax() As Double
        Get
            Return m_dXmax
        End Get
        Set(ByVal value As Double)
            m_dXmax = value
        End Set
    End Property

    Public Property Ymax() As Double
        Get
            Return m_dYmax
        End Get
        Set(ByVal value As Double)
            m_dYmax = value
        End Set
    End Property
End Class
