Partial Class Tree
#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tvHier = New System.Windows.Forms.TreeView
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnFindFirst = New System.Windows.Forms.ToolBarButton
        Me.btnFindPrevious = New System.Windows.Forms.ToolBarButton
        Me.btnFindNext = New System.Windows.Forms.ToolBarButton
        Me.btnFindLast = New System.Windows.Forms.ToolBarButton
        Me.LegendView = New System.Windows.Forms.ListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.sbTitle = New System.Windows.Forms.StatusBar
        Me.sbpTtl = New System.Windows.Forms.StatusBarPanel
        Me.ttTree = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.sbpTtl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvHier
        '
        Me.tvHier.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvHier.FullRowSelect = True
        Me.tvHier.HideSelection = False
        Me.tvHier.ImageIndex = -1
        Me.tvHier.Location = New System.Drawing.Point(0, 20)
        Me.tvHier.Name = "tvHier"
        Me.tvHier.SelectedImageIndex = -1
        Me.tvHier.Size = New System.Drawing.Size(280, 140)
        Me.tvHier.TabIndex = 3
        Me.ttTree.SetToolTip(Me.tvHier, "Objects hierarchy tree")
        '
        'ToolBar1
        '
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnFindFirst, Me.btnFindPrevious, Me.btnFindNext, Me.btnFindLast})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 260)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(280, 28)
        Me.ToolBar1.TabIndex = 9
        '
        'btnFindFirst
        '
        Me.btnFindFirst.ImageIndex = 0
        Me.btnFindFirst.ToolTipText = "Find First"
        '
        'btnFindPrevious
        '
        Me.btnFindPrevious.ImageIndex = 1
        Me.btnFindPrevious.ToolTipText = "Find Previous"
        '
        'btnFindNext
        '
        Me.btnFindNext.ImageIndex = 2
        Me.btnFindNext.ToolTipText = "Find Next"
        '
        'btnFindLast
        '
        Me.btnFindLast.ImageIndex = 3
        Me.btnFindLast.ToolTipText = "Find Last"
        '
        'LegendView
        '
        Me.LegendView.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LegendView.FullRowSelect = True
        Me.LegendView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LegendView.HideSelection = False
        Me.LegendView.Location = New System.Drawing.Point(0, 163)
        Me.LegendView.MultiSelect = False
        Me.LegendView.Name = "LegendView"
        Me.LegendView.Size = New System.Drawing.Size(280, 97)
        Me.LegendView.TabIndex = 10
        Me.ttTree.SetToolTip(Me.LegendView, "Legend for hierarchy tree. Click to select first object with given status.")
        Me.LegendView.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 160)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(280, 3)
        Me.Splitter1.TabIndex = 11
        Me.Splitter1.TabStop = False
        '
        'sbTitle
        '
        Me.sbTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbTitle.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.sbTitle.Location = New System.Drawing.Point(0, 0)
        Me.sbTitle.Name = "sbTitle"
        Me.sbTitle.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpTtl})
        Me.sbTitle.ShowPanels = True
        Me.sbTitle.Size = New System.Drawing.Size(280, 20)
        Me.sbTitle.SizingGrip = False
        Me.sbTitle.TabIndex = 1
        '
        'sbpTtl
        '
        Me.sbpTtl.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpTtl.Text = "Objects"
        Me.sbpTtl.Width = 280
        '
        'Tree
        '
        Me.Controls.Add(Me.tvHier)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.LegendView)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.sbTitle)
        Me.Name = "Tree"
        Me.Size = New System.Drawing.Size(280, 288)
        CType(Me.sbpTtl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents tvHier As System.Windows.Forms.TreeView
    Friend WithEvents LegendView As System.Windows.Forms.ListView
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnFindFirst As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnFindPrevious As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnFindNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnFindLast As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents sbpTtl As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbTitle As System.Windows.Forms.StatusBar
    Friend WithEvents ttTree As System.Windows.Forms.ToolTip
End Class
