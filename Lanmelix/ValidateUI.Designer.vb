Imports Torvirio.Lanmelix.Base

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValidateUI
    Inherits Lanmelix.CommonUI

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents svInput As SpotView
    Friend WithEvents svOutput As SpotView
    Friend WithEvents lbInput As System.Windows.Forms.Label
    Friend WithEvents lbOutput As System.Windows.Forms.Label
    Friend WithEvents VToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents tbButton_SE As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_ZoomExt As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_ZoomOut As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_ZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_LayersBRA As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_LayersBTA As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButton_LayersAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tbButton_LayersNTA As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ttValidateUI As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ValidateUI))
        Me.lbOutput = New System.Windows.Forms.Label
        Me.lbInput = New System.Windows.Forms.Label
        Me.svOutput = New SpotView
        Me.svInput = New SpotView
        Me.VToolBar = New System.Windows.Forms.ToolBar
        Me.tbButton_SE = New System.Windows.Forms.ToolBarButton
        Me.tbSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.tbButton_LayersAll = New System.Windows.Forms.ToolBarButton
        Me.tbButton_LayersBRA = New System.Windows.Forms.ToolBarButton
        Me.tbButton_LayersBTA = New System.Windows.Forms.ToolBarButton
        Me.tbButton_LayersNTA = New System.Windows.Forms.ToolBarButton
        Me.tbSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.tbButton_ZoomIn = New System.Windows.Forms.ToolBarButton
        Me.tbButton_ZoomExt = New System.Windows.Forms.ToolBarButton
        Me.tbButton_ZoomOut = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ttValidateUI = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonPanel.SuspendLayout()
        '
        'pnCommon
        '
        Me.CommonPanel.Controls.Add(Me.VToolBar)
        Me.CommonPanel.Controls.Add(Me.lbOutput)
        Me.CommonPanel.Controls.Add(Me.lbInput)
        Me.CommonPanel.Controls.Add(Me.svOutput)
        Me.CommonPanel.Controls.Add(Me.svInput)
        Me.CommonPanel.ImeMode = System.Windows.Forms.ImeMode.On
        Me.CommonPanel.Name = "pnCommon"
        '
        'lbOutput
        '
        Me.lbOutput.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbOutput.Font = New System.Drawing.Font("Arial", 7.8!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbOutput.Location = New System.Drawing.Point(414, 0)
        Me.lbOutput.Name = "lbOutput"
        Me.lbOutput.Size = New System.Drawing.Size(150, 20)
        Me.lbOutput.TabIndex = 8
        Me.lbOutput.Text = "Output Spot"
        Me.lbOutput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbInput
        '
        Me.lbInput.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbInput.Font = New System.Drawing.Font("Arial", 7.8!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInput.Location = New System.Drawing.Point(260, 0)
        Me.lbInput.Name = "lbInput"
        Me.lbInput.Size = New System.Drawing.Size(150, 20)
        Me.lbInput.TabIndex = 9
        Me.lbInput.Text = "Input Spot"
        Me.lbInput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'svOutput
        '
        Me.svOutput.Spots = Nothing
        Me.svOutput.Extents = Nothing
        Me.svOutput.HorizontalPosition = 0.0
        Me.svOutput.Location = New System.Drawing.Point(414, 20)
        Me.svOutput.Name = "svOutput"
        Me.svOutput.SpotId = Nothing
        Me.svOutput.SpotList = Nothing
        Me.svOutput.TabIndex = 2
        Me.svOutput.View = New ViewParameters(0.0, 0.0, 1.0)
        Me.svOutput.VerticalPosition = 0.0
        Me.svOutput.Zoom = 1.0
        '
        'svInput
        '
        Me.svInput.Spots = Nothing
        Me.svInput.Extents = Nothing
        Me.svInput.HorizontalPosition = 0.0
        Me.svInput.Location = New System.Drawing.Point(260, 20)
        Me.svInput.Name = "svInput"
        Me.svInput.SpotId = Nothing
        Me.svInput.SpotList = Nothing
        Me.svInput.TabIndex = 1
        Me.svInput.View = New ViewParameters(0.0, 0.0, 1.0)
        Me.svInput.VerticalPosition = 0.0
        Me.svInput.Zoom = 1.0
        '
        'VToolBar
        '
        Me.VToolBar.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.VToolBar.AutoSize = False
        Me.VToolBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbButton_SE, Me.tbSeparator1, Me.tbButton_LayersAll, Me.tbButton_LayersBRA, Me.tbButton_LayersBTA, Me.tbButton_LayersNTA, Me.tbSeparator2, Me.tbButton_ZoomIn, Me.tbButton_ZoomExt, Me.tbButton_ZoomOut})
        Me.VToolBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.VToolBar.DropDownArrows = True
        Me.VToolBar.ImageList = Me.ImageList1
        Me.VToolBar.Location = New System.Drawing.Point(0, 372)
        Me.VToolBar.Name = "VToolBar"
        Me.VToolBar.ShowToolTips = True
        Me.VToolBar.Size = New System.Drawing.Size(573, 30)
        Me.VToolBar.TabIndex = 10
        Me.VToolBar.TabStop = True
        Me.VToolBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ttValidateUI.SetToolTip(Me.VToolBar, "Tools for spots validation")
        Me.VToolBar.Wrappable = False
        '
        'tbButton_SE
        '
        Me.tbButton_SE.ImageIndex = 0
        Me.tbButton_SE.ToolTipText = "Run SuperEdit"
        '
        'tbSeparator1
        '
        Me.tbSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbButton_LayersAll
        '
        Me.tbButton_LayersAll.ImageIndex = 1
        Me.tbButton_LayersAll.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbButton_LayersAll.ToolTipText = "All layers"
        '
        'tbButton_LayersBRA
        '
        Me.tbButton_LayersBRA.Enabled = False
        Me.tbButton_LayersBRA.ImageIndex = 2
        Me.tbButton_LayersBRA.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbButton_LayersBRA.ToolTipText = "BRA layer"
        '
        'tbButton_LayersBTA
        '
        Me.tbButton_LayersBTA.Enabled = False
        Me.tbButton_LayersBTA.ImageIndex = 3
        Me.tbButton_LayersBTA.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbButton_LayersBTA.ToolTipText = "BTA layer"
        '
        'tbButton_LayersNTA
        '
        Me.tbButton_LayersNTA.Enabled = False
        Me.tbButton_LayersNTA.ImageIndex = 4
        Me.tbButton_LayersNTA.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbButton_LayersNTA.ToolTipText = "NTA layer"
        '
        'tbSeparator2
        '
        Me.tbSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbButton_ZoomIn
        '
        Me.tbButton_ZoomIn.ImageIndex = 5
        Me.tbButton_ZoomIn.ToolTipText = "Zoom In"
        '
        'tbButton_ZoomExt
        '
        Me.tbButton_ZoomExt.ImageIndex = 6
        Me.tbButton_ZoomExt.ToolTipText = "Zoom Extents"
        '
        'tbButton_ZoomOut
        '
        Me.tbButton_ZoomOut.ImageIndex = 7
        Me.tbButton_ZoomOut.ToolTipText = "Zoom Out"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.AddStrip(New Bitmap(8 * 16, 16))
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ValidateUI
        '
        Me.ImeMode = System.Windows.Forms.ImeMode.On
        Me.Name = "ValidateUI"
        Me.CommonPanel.ResumeLayout(False)

    End Sub
End Class
