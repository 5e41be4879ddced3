' A scrollable, zoomable viewer that paints either one element picked by id or a bounding region
' around a comma-separated list of ids, both taken from a TSLVDB.Drawing. Scroll bar values and a
' ViewParameters object (two positions and a zoom) are kept in step. Scrolling, resizing, zoom
' changes and view assignment each convert between the two and then call SetScrollBars. A mouse
' drag on the picture draws a rubber box; on release the box becomes a new centre and zoom, which
' is applied through View before the Window event is raised. SpotId and SpotList exclude each
' other, so setting one clears the other.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports TSLVDB

Public Class SpotView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Passes on the Scroll events of both inner scroll bars, with the scroll bar itself as sender.
    ''' </summary>
    Public Shadows Event Scroll As System.EventHandler(Of ScrollEventArgs)
    ''' <summary>
    ''' Raised only at the end of a completed drag-zoom, after View holds the new centre and zoom.
    ''' </summary>
    Public Event Window As System.EventHandler(Of System.EventArgs)

    Private m_sSpotID As String = Nothing
    ''' <summary>
    ''' Element found for m_sSpotID; when set, Paint draws it in preference to the extents region.
    ''' </summary>
    Private m_eSpot As TSLVDB.Element = Nothing
    Private m_sSpotList As String = Nothing
    Private m_drwSpots As TSLVDB.Drawing = Nothing
    ''' <summary>
    ''' Shared by the position and zoom properties; their setters write into this object rather than
    ''' replacing it, so whoever passed it in through View sees the changes.
    ''' </summary>
    Private m_viewParameters As New ViewParameters(0.0, 0.0, 1.0)
    ''' <summary>
    ''' Region painted when no single element is selected; it is read only while m_bValid is True.
    ''' </summary>
    Private m_extents As New Extents(0.0, 0.0, 0.0, 0.0)
    ''' <summary>
    ''' True only when m_extents holds a usable region, set by Extents or by a SpotList with at
    ''' least one id that was found.
    ''' </summary>
    Private m_bValid As Boolean
    Private m_bMouseDown As Boolean
    ''' <summary>
    ''' Recorded at mouse down and fixed for the whole drag; it picks both the overlay style and the
    ''' zoom formula.
    ''' </summary>
    Private m_bRightButton As Boolean
    ''' <summary>
    ''' Rubber box in picture coordinates, kept with non-negative width and height; m_DownPoint is
    ''' the fixed corner it grows from.
    ''' </summary>
    Private m_ZoomRect As Rectangle
    Private m_DownPoint As Point

    ''' <summary>
    ''' SetScrollBars runs after InitializeComponent because it sizes the bars from SpotPicture. At
    ''' zoom 1 and position 0 it sets each bar to minus half the picture size.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        SetScrollBars()
    End Sub

    ''' <summary>
    ''' The centre is read from the bars while SpotPicture still has its old size, so the same point
    ''' stays centred once the new size is applied. The final SetScrollBars then rescales the bar
    ''' ranges to the new size.
    ''' </summary>
    Private Sub ucSpotView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim Ratio As Double

        'getting scrollbar position
        Ratio = HorizontalScrollBar.Value + 0.5 * SpotPicture.Width
        'conversion
        Ratio /= HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum
        'taking zoom into account
        Ratio /= Math.Sqrt(Zoom)
        HorizontalPosition = Ratio
        'getting scrollbar position
        Ratio = VerticalScrollBar.Value + 0.5 * SpotPicture.Height
        'conversion
        Ratio /= VerticalScrollBar.Maximum - VerticalScrollBar.Minimum
        'taking zoom into account
        Ratio /= Math.Sqrt(Zoom)
        VerticalPosition = Ratio

        Me.SpotPicture.SetBounds(0, 0, Me.ClientRectangle.Width - Me.VerticalScrollBar.Width, Me.ClientRectangle.Height - Me.HorizontalScrollBar.Height)
        VerticalScrollBar.Height = ClientRectangle.Height - GapLabel.Height
        HorizontalScrollBar.Width = ClientRectangle.Width - GapLabel.Width

        'setting scrollbars
        SetScrollBars()
    End Sub

    ''' <summary>
    ''' Maps the stored positions onto the bars: value = position × range × √Zoom − half the picture
    ''' size, which inverts the formula in the ValueChanged handlers. Example: width 200, zoom 1
    ''' gives a range of −300..300; position 1/6 gives 1/6 × 600 − 100 = 0.
    ''' </summary>
    Private Sub SetScrollBars()
        Dim iValue As Integer
        Dim dHorExtents, dVerExtents As Double

        ' Any rescale cancels a drag that is in progress, so a stale rubber box is never applied.
        m_bMouseDown = False
        m_bRightButton = False

        ' Each bar spans ±1.5 picture sizes scaled by √Zoom. A higher zoom therefore gives a
        ' longer scroll range for the same picture.
        dHorExtents = 1.5 * SpotPicture.Width * Math.Sqrt(Zoom)
        dVerExtents = 1.5 * SpotPicture.Height * Math.Sqrt(Zoom)
        'resetting minimum and maximum
        HorizontalScrollBar.Minimum = 0 - CInt(dHorExtents)
        HorizontalScrollBar.Maximum = CInt(dHorExtents)
        'resetting large and small changes
        HorizontalScrollBar.LargeChange = SpotPicture.Width
        HorizontalScrollBar.SmallChange = CInt(0.1 * HorizontalScrollBar.LargeChange)
        iValue = CInt(HorizontalPosition * (HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum) * Math.Sqrt(Zoom) - 0.5 * SpotPicture.Width)
        ' Clamps into the range, because setting a ScrollBar Value outside Minimum..Maximum throws
        ' ArgumentOutOfRangeException.
        If (iValue < HorizontalScrollBar.Minimum) Then
            HorizontalScrollBar.Value = HorizontalScrollBar.Minimum
        Else
            If (iValue > HorizontalScrollBar.Maximum) Then
                HorizontalScrollBar.Value = HorizontalScrollBar.Maximum
            Else
                HorizontalScrollBar.Value = iValue
            End If
        End If

        'setting verticle scrollbars
        'resetting minimum and maximum
        VerticalScrollBar.Minimum = 0 - CInt(dVerExtents)
        VerticalScrollBar.Maximum = CInt(dVerExtents)
        'resetting large and small changes
        VerticalScrollBar.LargeChange = SpotPicture.Height
        VerticalScrollBar.SmallChange = CInt(0.1 * VerticalScrollBar.LargeChange)
        iValue = CInt(VerticalPosition * (VerticalScrollBar.Maximum - VerticalScrollBar.Minimum) * Math.Sqrt(Zoom) - 0.5 * SpotPicture.Height)
        If (iValue < VerticalScrollBar.Minimum) Then
            VerticalScrollBar.Value = VerticalScrollBar.Minimum
        Else
            If (iValue > VerticalScrollBar.Maximum) Then
                VerticalScrollBar.Value = VerticalScrollBar.Maximum
            Else
                VerticalScrollBar.Value = iValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the bar value back to a position: (value + half width) / range / √Zoom. Example:
    ''' value 0, width 200, range 600, zoom 1 gives 100 / 600 ≈ 0.167.
    ''' </summary>
    Private Sub sbHor_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalScrollBar.ValueChanged
        Dim Ratio As Double

        'getting scrollbar position
        Ratio = HorizontalScrollBar.Value + 0.5 * SpotPicture.Width
        'conversion
        Ratio /= HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum
        'taking zoom into account
        Ratio /= Math.Sqrt(Zoom)

        HorizontalPosition = Ratio
        SpotPicture.Invalidate()
    End Sub

    Private Sub sbVer_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VerticalScrollBar.ValueChanged
        Dim Ratio As Double

        'getting scrollbar position
        Ratio = VerticalScrollBar.Value + 0.5 * SpotPicture.Height
        'conversion
        Ratio /= VerticalScrollBar.Maximum - VerticalScrollBar.Minimum
        'taking zoom into account
        Ratio /= Math.Sqrt(Zoom)

        VerticalPosition = Ratio
        SpotPicture.Invalidate()
    End Sub

    Private Sub sbHor_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HorizontalScrollBar.Scroll
        RaiseEvent Scroll(sender, e)
    End Sub

    Private Sub sbVer_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles VerticalScrollBar.Scroll
        RaiseEvent Scroll(sender, e)
    End Sub

    ''' <summary>
    ''' Only the first button pressed starts a drag; further presses are ignored until MouseUp.
    ''' </summary>
    Private Sub pbSpot_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SpotPicture.MouseDown
        If m_bMouseDown Then Exit Sub
        m_bMouseDown = True
        m_bRightButton = (e.Button = MouseButtons.Right)
        m_ZoomRect = Rectangle.FromLTRB(e.X, e.Y, e.X, e.Y)
        m_DownPoint.X = e.X
        m_DownPoint.Y = e.Y
    End Sub

    Private Sub pbSpot_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SpotPicture.MouseMove
        If m_bMouseDown Then
            ' The box is normalised on every move, so dragging left or up still gives a positive
            ' width and height.
            If e.X > m_DownPoint.X Then
                m_ZoomRect.X = m_DownPoint.X
                m_ZoomRect.Width = e.X - m_DownPoint.X
            Else
                m_ZoomRect.X = e.X
                m_ZoomRect.Width = m_DownPoint.X - e.X
            End If
            If e.Y > m_DownPoint.Y Then
                m_ZoomRect.Y = m_DownPoint.Y
                m_ZoomRect.Height = e.Y - m_DownPoint.Y
            Else
                m_ZoomRect.Y = e.Y
                m_ZoomRect.Height = m_DownPoint.Y - e.Y
            End If
            SpotPicture.Invalidate()
        End If
    End Sub

    Private Sub pbSpot_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SpotPicture.MouseUp
        Dim iX, iY As Integer
        Dim dZoom As Double
        Dim dRatioX, dRatioY As Double

        If Not m_bMouseDown Then Exit Sub
        m_bMouseDown = False
        ' Anything under 2 pixels in both directions counts as a click, and the repaint only
        ' clears the overlay. A thin box that is 2 or more pixels along one axis is still applied.
        If (m_ZoomRect.Width < 2 And m_ZoomRect.Height < 2) Then
            SpotPicture.Invalidate()
            Exit Sub
        End If

        ' Box size as a fraction of the picture. Example: a 100×30 box in a 400×300 picture gives
        ' 0.25 and 0.1.
        dRatioX = m_ZoomRect.Width / SpotPicture.Width
        dRatioY = m_ZoomRect.Height / SpotPicture.Height
        ' Right drag multiplies by the smaller fraction (1 × 0.1 = 0.1, clamped to 1/9 by the Zoom
        ' setter). Left drag divides by the larger one (1 / 0.25 = 4), so the box's longer
        ' relative side fills the picture.
        If m_bRightButton Then
            If dRatioX > dRatioY Then
                dZoom = Zoom * dRatioY
            Else
                dZoom = Zoom * dRatioX
            End If
        Else
            If dRatioX > dRatioY Then
                dZoom = Zoom / dRatioX
            Else
                dZoom = Zoom / dRatioY
            End If
        End If

        ' Right drag applies the zoom first, so the offset below is taken from the rescaled bars.
        ' The centre then moves away from the box, the opposite way to a left drag.
        If m_bRightButton Then
            Zoom = dZoom
            iX = CInt(HorizontalScrollBar.Value - (m_ZoomRect.Left + m_ZoomRect.Right - SpotPicture.Width) / 2.0)
            iY = CInt(VerticalScrollBar.Value - (m_ZoomRect.Top + m_ZoomRect.Bottom - SpotPicture.Height) / 2.0)
            ' The first constructor argument comes from the vertical bar and the second from the
            ' horizontal one, each by the same formula as the ValueChanged handlers.
            m_viewParameters = New ViewParameters((iY + 0.5 * SpotPicture.Height) / (VerticalScrollBar.Maximum - VerticalScrollBar.Minimum) / Math.Sqrt(Zoom), (iX + 0.5 * SpotPicture.Width) / (HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum) / Math.Sqrt(Zoom), Zoom)
        Else
            ' The new centre is the box centre in scroll units.
            iX = CInt(HorizontalScrollBar.Value + (m_ZoomRect.Left + m_ZoomRect.Right - SpotPicture.Width) / 2.0)
            iY = CInt(VerticalScrollBar.Value + (m_ZoomRect.Top + m_ZoomRect.Bottom - SpotPicture.Height) / 2.0)
            ' Left drag keeps the old zoom until View applies dZoom, clamped here to the same
            ' 1/9..9 range as the Zoom setter.
            m_viewParameters = New ViewParameters((iY + 0.5 * SpotPicture.Height) / (VerticalScrollBar.Maximum - VerticalScrollBar.Minimum) / Math.Sqrt(Zoom), (iX + 0.5 * SpotPicture.Width) / (HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum) / Math.Sqrt(Zoom), Math.Max(1.0 / 9.0, Math.Min(9.0, dZoom)))
        End If

        ' The view takes its new centre and zoom, then Window tells the handlers, which read View.
        View = m_viewParameters
        RaiseEvent Window(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Drawing goes through a native device context obtained from the Graphics, and the overlay is
    ''' drawn with GDI+ afterwards.
    ''' </summary>
    Private Sub pbSpot_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles SpotPicture.Paint
        Dim g As System.IntPtr

        g = e.Graphics.GetHdc

        If Not (m_eSpot Is Nothing) Then
            ' The drawing window is the picture size times Zoom, centred and shifted by the bar
            ' values. CShort throws OverflowException if any bound falls outside −32768..32767.
            m_eSpot.Draw(g, CShort(-0.5 * SpotPicture.Width * Zoom - HorizontalScrollBar.Value), CShort(-0.5 * SpotPicture.Height * Zoom - VerticalScrollBar.Value), CShort(0.5 * SpotPicture.Width * Zoom - HorizontalScrollBar.Value), CShort(0.5 * SpotPicture.Height * Zoom - VerticalScrollBar.Value))
        Else
            If (m_bValid AndAlso Not (m_drwSpots Is Nothing)) Then
                m_drwSpots.DrawView(g, CShort(-0.5 * SpotPicture.Width * Zoom - HorizontalScrollBar.Value), CShort(-0.5 * SpotPicture.Height * Zoom - VerticalScrollBar.Value), CShort(0.5 * SpotPicture.Width * Zoom - HorizontalScrollBar.Value), CShort(0.5 * SpotPicture.Height * Zoom - VerticalScrollBar.Value), m_extents.Xmin, m_extents.Ymin, m_extents.Xmax, m_extents.Ymax)
            End If
        End If

        ' The handle must be released before FillRectangle, because a Graphics cannot draw while
        ' its HDC is held.
        e.Graphics.ReleaseHdc(g)

        If (m_bMouseDown) Then
            ' Half-transparent cyan lets the picture show through the box.
            Using sb As New SolidBrush(System.Drawing.Color.FromArgb(128, System.Drawing.Color.Cyan))
            e.Graphics.CompositingMode = CompositingMode.SourceOver
            ' For a right drag, four strips tile everything outside the box in a pinwheel (left,
            ' top, right, bottom) without overlapping, so the alpha is never applied twice.
            If m_bRightButton Then
                Dim rect1, rect2, rect3, rect4 As Rectangle
                rect1 = Rectangle.FromLTRB(0, 0, m_ZoomRect.Left, m_ZoomRect.Bottom)
                rect2 = Rectangle.FromLTRB(m_ZoomRect.Left, 0, SpotPicture.Width, m_ZoomRect.Top)
                rect3 = Rectangle.FromLTRB(m_ZoomRect.Right, m_ZoomRect.Top, SpotPicture.Width, SpotPicture.Height)
                rect4 = Rectangle.FromLTRB(0, m_ZoomRect.Bottom, m_ZoomRect.Right, SpotPicture.Height)
                e.Graphics.FillRectangle(sb, rect1)
                e.Graphics.FillRectangle(sb, rect2)
                e.Graphics.FillRectangle(sb, rect3)
                e.Graphics.FillRectangle(sb, rect4)
            Else
                e.Graphics.FillRectangle(sb, m_ZoomRect)
            End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' The getter returns the internal object itself. The setter keeps a reference to the caller's
    ''' object, and SpotList later overwrites its fields.
    ''' </summary>
    Public Property Extents() As Extents
        Get
            If m_bValid Then
                Extents = m_extents
            Else
                Extents = Nothing
            End If
        End Get
        Set(ByVal value As Extents)
            ' Nothing only marks the region invalid; the old m_extents object is kept.
            If value Is Nothing Then
                m_bValid = False
            Else
                m_extents = value
                m_bValid = True
            End If
            SpotPicture.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Setting an id clears SpotList first. VB string comparison treats Nothing and "" as equal, so
    ''' switching between them exits early. A non-numeric id throws in CInt, and an id that is not
    ''' found leaves no element selected.
    ''' </summary>
    Public Property SpotId() As String
        Get
            SpotId = m_sSpotID
        End Get
        Set(ByVal value As String)
            Dim drwView As TSLVDB.Drawing
            Dim eSpot As TSLVDB.Element

            If Not (SpotList Is Nothing) Then
                SpotList = Nothing
            End If

            eSpot = Nothing
            If (value = m_sSpotID) Then Exit Property
            m_sSpotID = value
            drwView = m_drwSpots
            If Not (drwView Is Nothing) Then
                If Not (value Is Nothing) AndAlso value.Length > 0 Then
                    eSpot = drwView.FindElementById(CInt(value), 0)
                End If
            End If
            ' Repaints only when the element really changes.
            If Not (eSpot Is m_eSpot) Then
                m_eSpot = eSpot
                SpotPicture.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes the union of the bounding boxes of the listed ids and skips ids that are not found.
    ''' Nothing is computed or repainted while no drawing is set.
    ''' </summary>
    Public Property SpotList() As String
        Get
            SpotList = m_sSpotList
        End Get
        Set(ByVal asSpots As String)
            Dim sSpotId As String
            Dim drwView As TSLVDB.Drawing
            Dim eSpot As TSLVDB.Element
            Dim bFirst As Boolean
            Dim dXMin, dXMax, dYMin, dYMax As Double

            ' Assigning SpotId also clears SpotList. m_sSpotList still holds its old value at that
            ' point, so assigning Nothing here is what keeps the two properties exclusive.
            If Not (SpotId Is Nothing) Then
                SpotId = Nothing
            End If

            If (asSpots = m_sSpotList) Then Exit Property
            m_sSpotList = asSpots
            m_bValid = False
            drwView = m_drwSpots
            If Not (drwView Is Nothing) Then
                If Not (m_sSpotList Is Nothing) Then
                    bFirst = False
                    eSpot = Nothing
                    For Each sSpotId In asSpots.Split(","c)
                        eSpot = drwView.FindElementById(CInt(sSpotId), 0)
                        If Not (eSpot Is Nothing) Then
                            dXMin = eSpot.GetExtentXMin
                            dYMin = eSpot.GetExtentYMin
                            dXMax = eSpot.GetExtentXMax
                            dYMax = eSpot.GetExtentYMax
                            ' bFirst turns True at the first id that is found. That box seeds the
                            ' union, and later boxes only widen it.
                            If Not bFirst Then
                                bFirst = True
                                m_extents.Xmin = dXMin
                                m_extents.Ymin = dYMin
                                m_extents.Xmax = dXMax
                                m_extents.Ymax = dYMax
                            Else
                                If (dXMin < m_extents.Xmin) Then m_extents.Xmin = dXMin
                                If (dYMin < m_extents.Ymin) Then m_extents.Ymin = dYMin
                                If (dXMax > m_extents.Xmax) Then m_extents.Xmax = dXMax
                                If (dYMax > m_extents.Ymax) Then m_extents.Ymax = dYMax
                            End If
                        End If
                    Next
                    If bFirst Then
                        m_bValid = True
                        ' Widens the union by 20% about its centre, reusing dXMax/dYMax as the
                        ' centre and dXMin/dYMin as the half-size. Example: X 10..30 gives centre
                        ' 20, half-size 12, result 8..32.
                        dXMax = 0.5 * (m_extents.Xmin + m_extents.Xmax)
                        dYMax = 0.5 * (m_extents.Ymin + m_extents.Ymax)
                        dXMin = 0.6 * (m_extents.Xmax - m_extents.Xmin)
                        dYMin = 0.6 * (m_extents.Ymax - m_extents.Ymin)
                        m_extents.Xmin = dXMax - dXMin
                        m_extents.Xmax = dXMax + dXMin
                        m_extents.Ymin = dYMax - dYMin
                        m_extents.Ymax = dYMax + dYMin
                    Else
                        ' If no id was found, the list is dropped, so SpotList reads back as
                        ' Nothing.
                        m_sSpotList = Nothing
                    End If
                    SpotPicture.Invalidate()
                End If
            End If
        End Set
    End Property

    <CLSCompliant(False)> _
    Public Property Spots() As TSLVDB.Drawing
        Get
            Spots = m_drwSpots
        End Get
        Set(ByVal value As TSLVDB.Drawing)
            ' A different drawing clears SpotId, which also clears SpotList, so no element or
            ' region from the old drawing is kept.
            If Not (value Is m_drwSpots) Then
                m_drwSpots = value
                SpotId = Nothing
                SpotPicture.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter first stores the current centre from the bars at the old scale, then clamps the
    ''' value to 1/9..9 (for example 12 becomes 9). SetScrollBars then maps that same centre into
    ''' the rescaled range.
    ''' </summary>
    Public Property Zoom() As Double
        Get
            If m_viewParameters Is Nothing Then
                Zoom = 0.0
            Else
                Zoom = m_viewParameters.Zoom
            End If
        End Get
        Set(ByVal dValue As Double)
            'First storing rescaled returning point
            HorizontalPosition = ((HorizontalScrollBar.Value + 0.5 * SpotPicture.Width) / (HorizontalScrollBar.Maximum - HorizontalScrollBar.Minimum)) / Math.Sqrt(Zoom)
            VerticalPosition = ((VerticalScrollBar.Value + 0.5 * SpotPicture.Height) / (VerticalScrollBar.Maximum - VerticalScrollBar.Minimum)) / Math.Sqrt(Zoom)

            'then setting zoom factor
            If dValue < 1.0 / 9.0 Then
                m_viewParameters.Zoom = 1.0 / 9.0
            Else
                If dValue > 9.0 Then
                    m_viewParameters.Zoom = 9.0
                Else
                    m_viewParameters.Zoom = dValue
                End If
            End If

            'then redefining scroll bars and refreshing
            SetScrollBars()
            SpotPicture.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The setter copies the positions into the current object before it applies the zoom. The Zoom
    ''' setter then re-derives the positions from the bars that were just set.
    ''' </summary>
    Public Property View() As ViewParameters
        Get
            View = m_viewParameters
        End Get
        Set(ByVal value As ViewParameters)
            HorizontalPosition = value.HorizontalPosition
            VerticalPosition = value.VerticalPosition
            SetScrollBars()
            Zoom = value.Zoom
        End Set
    End Property

    ''' <summary>
    ''' Each write immediately repositions the bars through SetScrollBars. Setting a bar Value
    ''' raises ValueChanged, which writes the position back from the bar.
    ''' </summary>
    Public Property HorizontalPosition() As Double
        Get
            If m_viewParameters Is Nothing Then
                HorizontalPosition = 0.0
            Else
                HorizontalPosition = m_viewParameters.HorizontalPosition
            End If
        End Get
        Set(ByVal dValue As Double)
            m_viewParameters.HorizontalPosition = dValue
            SetScrollBars()
        End Set
    End Property

    Public Property VerticalPosition() As Double
        Get
            If m_viewParameters Is Nothing Then
                VerticalPosition = 0.0
            Else
                VerticalPosition = m_viewParameters.VerticalPosition
            End If
        End Get
        Set(ByVal dValue As Double)
            m_viewParameters.VerticalPosition = dValue
            SetScrollBars()
        End Set
    End Property

    ''' <summary>
    ''' Restores the centre to 0,0 and the zoom to 1 through View, so the bars are rebuilt too.
    ''' </summary>
    Public Sub ResetView()
        View = New ViewParameters(0.0, 0.0, 1.0)
    End Sub

End Class
