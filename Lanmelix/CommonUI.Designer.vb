<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommonUI
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents StBar As System.Windows.Forms.StatusBar
    Friend WithEvents spNodeNm As System.Windows.Forms.StatusBarPanel
    Friend WithEvents spProcSt As System.Windows.Forms.StatusBarPanel
    Friend WithEvents spEmpty As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnMain As System.Windows.Forms.Panel
    Friend WithEvents pnUpper As System.Windows.Forms.Panel
    Friend WithEvents pnLeft As System.Windows.Forms.Panel
    Friend WithEvents pnButtons As System.Windows.Forms.Panel
    Friend WithEvents btReset As System.Windows.Forms.Button
    Friend WithEvents btProcess As System.Windows.Forms.Button
    Friend WithEvents btApprove As System.Windows.Forms.Button
    Friend WithEvents rtLog As Torvirio.Lanmelix.LogControl
    Friend WithEvents tvHier As Torvirio.Lanmelix.Tree
    Friend WithEvents spLeft As System.Windows.Forms.Splitter
    Friend WithEvents MainSplitter As System.Windows.Forms.Splitter
    Protected WithEvents CommonPanel As System.Windows.Forms.Panel
    Friend WithEvents lvDocs As Torvirio.Lanmelix.DocList
    Friend WithEvents pnLog As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ttCommonUI As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.StBar = New System.Windows.Forms.StatusBar()
        Me.spNodeNm = New System.Windows.Forms.StatusBarPanel()
        Me.spProcSt = New System.Windows.Forms.StatusBarPanel()
        Me.spEmpty = New System.Windows.Forms.StatusBarPanel()
        Me.pnMain = New System.Windows.Forms.Panel()
        Me.pnUpper = New System.Windows.Forms.Panel()
        Me.CommonPanel = New System.Windows.Forms.Panel()
        Me.MainSplitter = New System.Windows.Forms.Splitter()
        Me.pnLeft = New System.Windows.Forms.Panel()
        Me.lvDocs = New Torvirio.Lanmelix.DocList()
        Me.spLeft = New System.Windows.Forms.Splitter()
        Me.tvHier = New Torvirio.Lanmelix.Tree()
        Me.pnButtons = New System.Windows.Forms.Panel()
        Me.pnLog = New System.Windows.Forms.Panel()
        Me.rtLog = New Torvirio.Lanmelix.LogControl()
        Me.btReset = New System.Windows.Forms.Button()
        Me.btProcess = New System.Windows.Forms.Button()
        Me.btApprove = New System.Windows.Forms.Button()
        Me.ttCommonUI = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.spNodeNm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spProcSt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spEmpty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnMain.SuspendLayout()
        Me.pnUpper.SuspendLayout()
        Me.pnLeft.SuspendLayout()
        Me.pnButtons.SuspendLayout()
        Me.pnLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'StBar
        '
        Me.StBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.StBar.Location = New System.Drawing.Point(0, 482)
        Me.StBar.Name = "StBar"
        Me.StBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.spNodeNm, Me.spProcSt, Me.spEmpty})
        Me.StBar.ShowPanels = True
        Me.StBar.Size = New System.Drawing.Size(800, 22)
        Me.StBar.TabIndex = 0
        Me.StBar.Text = "StatusBar"
        '
        'spNodeNm
        '
        Me.spNodeNm.MinWidth = 50
        Me.spNodeNm.Name = "spNodeNm"
        Me.spNodeNm.Text = "Node name"
        Me.spNodeNm.ToolTipText = "Current node name"
        Me.spNodeNm.Width = 200
        '
        'spProcSt
        '
        Me.spProcSt.Name = "spProcSt"
        Me.spProcSt.Text = "Processing state"
        Me.spProcSt.ToolTipText = "Current node status"
        Me.spProcSt.Width = 200
        '
        'spEmpty
        '
        Me.spEmpty.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.spEmpty.Name = "spEmpty"
        Me.spEmpty.Width = 383
        '
        'pnMain
        '
        Me.pnMain.Controls.Add(Me.pnUpper)
        Me.pnMain.Controls.Add(Me.pnButtons)
        Me.pnMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnMain.Location = New System.Drawing.Point(0, 0)
        Me.pnMain.Name = "pnMain"
        Me.pnMain.Size = New System.Drawing.Size(800, 482)
        Me.pnMain.TabIndex = 2
        '
        'pnUpper
        '
        Me.pnUpper.Controls.Add(Me.CommonPanel)
        Me.pnUpper.Controls.Add(Me.MainSplitter)
        Me.pnUpper.Controls.Add(Me.pnLeft)
        Me.pnUpper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnUpper.Location = New System.Drawing.Point(0, 0)
        Me.pnUpper.Name = "pnUpper"
        Me.pnUpper.Size = New System.Drawing.Size(800, 402)
        Me.pnUpper.TabIndex = 4
        '
        'CommonPanel
        '
        Me.CommonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommonPanel.Location = New System.Drawing.Point(227, 0)
        Me.CommonPanel.Name = "CommonPanel"
        Me.CommonPanel.Size = New System.Drawing.Size(573, 402)
        Me.CommonPanel.TabIndex = 2
        '
        'MainSplitter
        '
        Me.MainSplitter.Location = New System.Drawing.Point(224, 0)
        Me.MainSplitter.MinExtra = 100
        Me.MainSplitter.MinSize = 100
        Me.MainSplitter.Name = "MainSplitter"
        Me.MainSplitter.Size = New System.Drawing.Size(3, 402)
        Me.MainSplitter.TabIndex = 1
        Me.MainSplitter.TabStop = False
        '
        'pnLeft
        '
        Me.pnLeft.Controls.Add(Me.lvDocs)
        Me.pnLeft.Controls.Add(Me.spLeft)
        Me.pnLeft.Controls.Add(Me.tvHier)
        Me.pnLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnLeft.Name = "pnLeft"
        Me.pnLeft.Size = New System.Drawing.Size(224, 402)
        Me.pnLeft.TabIndex = 4
        '
        'lvDocs
        '
        Me.lvDocs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDocs.Location = New System.Drawing.Point(0, 331)
        Me.lvDocs.LogDocId = ""
        Me.lvDocs.Name = "lvDocs"
        Me.lvDocs.Size = New System.Drawing.Size(224, 71)
        Me.lvDocs.TabIndex = 3
        '
        'spLeft
        '
        Me.spLeft.Dock = System.Windows.Forms.DockStyle.Top
        Me.spLeft.Location = New System.Drawing.Point(0, 328)
        Me.spLeft.MinExtra = 50
        Me.spLeft.MinSize = 50
        Me.spLeft.Name = "spLeft"
        Me.spLeft.Size = New System.Drawing.Size(224, 3)
        Me.spLeft.TabIndex = 2
        Me.spLeft.TabStop = False
        '
        'tvHier
        '
        Me.tvHier.CurrentObjectByHobject = Nothing
        Me.tvHier.CurrentObjectByXmlId = Nothing
        Me.tvHier.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvHier.Location = New System.Drawing.Point(0, 0)
        Me.tvHier.Name = "tvHier"
        Me.tvHier.ShowClassName = False
        Me.tvHier.Size = New System.Drawing.Size(224, 328)
        Me.tvHier.TabIndex = 0
        '
        'pnButtons
        '
        Me.pnButtons.Controls.Add(Me.pnLog)
        Me.pnButtons.Controls.Add(Me.btReset)
        Me.pnButtons.Controls.Add(Me.btProcess)
        Me.pnButtons.Controls.Add(Me.btApprove)
        Me.pnButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnButtons.Location = New System.Drawing.Point(0, 402)
        Me.pnButtons.Name = "pnButtons"
        Me.pnButtons.Size = New System.Drawing.Size(800, 80)
        Me.pnButtons.TabIndex = 3
        '
        'pnLog
        '
        Me.pnLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnLog.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnLog.Controls.Add(Me.rtLog)
        Me.pnLog.Location = New System.Drawing.Point(0, 0)
        Me.pnLog.Name = "pnLog"
        Me.pnLog.Size = New System.Drawing.Size(500, 80)
        Me.pnLog.TabIndex = 15
        '
        'rtLog
        '
        Me.rtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtLog.Location = New System.Drawing.Point(0, 0)
        Me.rtLog.Name = "rtLog"
        Me.rtLog.Size = New System.Drawing.Size(496, 76)
        Me.rtLog.TabIndex = 14
        '
        'btReset
        '
        Me.btReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btReset.BackColor = System.Drawing.SystemColors.Control
        Me.btReset.Enabled = False
        Me.btReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btReset.Location = New System.Drawing.Point(608, 40)
        Me.btReset.Name = "btReset"
        Me.btReset.Size = New System.Drawing.Size(88, 32)
        Me.btReset.TabIndex = 13
        Me.btReset.Text = "Reset"
        Me.ttCommonUI.SetToolTip(Me.btReset, "Reset changes")
        Me.btReset.UseVisualStyleBackColor = False
        '
        'btProcess
        '
        Me.btProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btProcess.BackColor = System.Drawing.SystemColors.Control
        Me.btProcess.Enabled = False
        Me.btProcess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btProcess.Location = New System.Drawing.Point(512, 40)
        Me.btProcess.Name = "btProcess"
        Me.btProcess.Size = New System.Drawing.Size(88, 32)
        Me.btProcess.TabIndex = 12
        Me.btProcess.Text = "Process"
        Me.ttCommonUI.SetToolTip(Me.btProcess, "Process this node again")
        Me.btProcess.UseVisualStyleBackColor = False
        '
        'btApprove
        '
        Me.btApprove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btApprove.BackColor = System.Drawing.SystemColors.Control
        Me.btApprove.Enabled = False
        Me.btApprove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btApprove.Location = New System.Drawing.Point(704, 40)
        Me.btApprove.Name = "btApprove"
        Me.btApprove.Size = New System.Drawing.Size(88, 32)
        Me.btApprove.TabIndex = 11
        Me.btApprove.Text = "Approve"
        Me.ttCommonUI.SetToolTip(Me.btApprove, "Approve changes and go to the next node")
        Me.btApprove.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CommonUI
        '
        Me.Controls.Add(Me.pnMain)
        Me.Controls.Add(Me.StBar)
        Me.Name = "CommonUI"
        Me.Size = New System.Drawing.Size(800, 504)
        CType(Me.spNodeNm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spProcSt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spEmpty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnMain.ResumeLayout(False)
        Me.pnUpper.ResumeLayout(False)
        Me.pnLeft.ResumeLayout(False)
        Me.pnButtons.ResumeLayout(False)
        Me.pnLog.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
