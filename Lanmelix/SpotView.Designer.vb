Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows.Forms

Partial Class SpotView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the component designer.
    Private components As System.ComponentModel.IContainer

    Protected WithEvents SpotPicture As System.Windows.Forms.PictureBox
    Protected WithEvents HorizontalScrollBar As System.Windows.Forms.HScrollBar
    Protected WithEvents GapLabel As System.Windows.Forms.Label
    Protected WithEvents VerticalScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents SpotViewToolTip As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SpotPicture = New System.Windows.Forms.PictureBox
        Me.HorizontalScrollBar = New System.Windows.Forms.HScrollBar
        Me.VerticalScrollBar = New System.Windows.Forms.VScrollBar
        Me.GapLabel = New System.Windows.Forms.Label
        Me.SpotViewToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SpotPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SpotPicture
        '
        Me.SpotPicture.BackColor = System.Drawing.SystemColors.Window
        Me.SpotPicture.Cursor = System.Windows.Forms.Cursors.Cross
        Me.SpotPicture.Location = New System.Drawing.Point(0, 0)
        Me.SpotPicture.Name = "SpotPicture"
        Me.SpotPicture.Size = New System.Drawing.Size(130, 130)
        Me.SpotPicture.TabIndex = 0
        Me.SpotPicture.TabStop = False
        Me.SpotViewToolTip.SetToolTip(Me.SpotPicture, "Spot view")
        '
        'HorizontalScrollBar
        '
        Me.HorizontalScrollBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HorizontalScrollBar.Location = New System.Drawing.Point(0, 130)
        Me.HorizontalScrollBar.Name = "HorizontalScrollBar"
        Me.HorizontalScrollBar.Size = New System.Drawing.Size(130, 20)
        Me.HorizontalScrollBar.TabIndex = 1
        '
        'VerticalScrollBar
        '
        Me.VerticalScrollBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerticalScrollBar.Location = New System.Drawing.Point(130, 0)
        Me.VerticalScrollBar.Name = "VerticalScrollBar"
        Me.VerticalScrollBar.Size = New System.Drawing.Size(20, 130)
        Me.VerticalScrollBar.TabIndex = 2
        '
        'GapLabel
        '
        Me.GapLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GapLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GapLabel.Location = New System.Drawing.Point(130, 130)
        Me.GapLabel.Name = "GapLabel"
        Me.GapLabel.Size = New System.Drawing.Size(20, 20)
        Me.GapLabel.TabIndex = 3
        '
        'SpotView
        '
        Me.Controls.Add(Me.GapLabel)
        Me.Controls.Add(Me.VerticalScrollBar)
        Me.Controls.Add(Me.HorizontalScrollBar)
        Me.Controls.Add(Me.SpotPicture)
        Me.Name = "SpotView"
        CType(Me.SpotPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class


Public Class TabInfo
    Dim m_sTabCaption As String
    Dim m_sTabDescription As String
    Dim m_ID As Integer
    Dim m_oProcUI As Base.ProcessingNodeUI
    Dim m_StateIcon As Drawing.Icon
    Dim m_StateID As Base.ProcessingNodeUI.StateId

    Public Property TabCaption() As String
        Get
            Return m_sTabCaption
        End Get
        Set(ByVal value As String)
            m_sTabCaption = value
        End Set
    End Property
    Public Property TabDescription() As String
        Get
            Return m_sTabDescription
        End Get
        Set(ByVal value As String)
            m_sTabDescription = value
        End Set
    End Property
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property NodeUI() As Base.ProcessingNodeUI
        Get
            Return m_oProcUI
        End Get
        Set(ByVal value As Base.ProcessingNodeUI)
            m_oProcUI = value
        End Set
    End Property
    Public Property StateIcon() As Drawing.Icon
        Get
            Return m_StateIcon
        End Get
        Set(ByVal value As Drawing.Icon)
            m_StateIcon = value
        End Set
    End Property
    Public Property StateId() As Base.ProcessingNodeUI.StateId
        Get
            Return m_StateID
        End Get
        Set(ByVal value As Base.ProcessingNodeUI.StateId)
            m_StateID = value
        End Set
    End Property
End Class
