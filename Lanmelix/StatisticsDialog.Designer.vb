<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatisticsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dgNodes As System.Windows.Forms.DataGrid
    Friend WithEvents TableStyleForNode As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents ColumnForName As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ColumnForErrors As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ColumnForWarnings As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ColumnForInfos As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ColumnForStatuses As System.Windows.Forms.DataGridTextBoxColumn

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents dgMessage As System.Windows.Forms.DataGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dgNodes = New System.Windows.Forms.DataGrid()
        Me.TableStyleForNode = New System.Windows.Forms.DataGridTableStyle()
        Me.ColumnForName = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.ColumnForErrors = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.ColumnForWarnings = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.ColumnForInfos = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.ColumnForStatuses = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dgMessage = New System.Windows.Forms.DataGrid()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tabStatsAndReports = New System.Windows.Forms.TabControl()
        Me.tabStatistics = New System.Windows.Forms.TabPage()
        Me.tabAdded = New System.Windows.Forms.TabPage()
        Me.lvAdded = New System.Windows.Forms.ListView()
        Me.tabDeleted = New System.Windows.Forms.TabPage()
        Me.lvDeleted = New System.Windows.Forms.ListView()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ttStatistics = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgNodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.dgMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStatsAndReports.SuspendLayout()
        Me.tabStatistics.SuspendLayout()
        Me.tabAdded.SuspendLayout()
        Me.tabDeleted.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgNodes
        '
        Me.dgNodes.AllowNavigation = False
        Me.dgNodes.AllowSorting = False
        Me.dgNodes.CaptionText = "Nodes"
        Me.dgNodes.DataMember = ""
        Me.dgNodes.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgNodes.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgNodes.Location = New System.Drawing.Point(0, 0)
        Me.dgNodes.Name = "dgNodes"
        Me.dgNodes.PreferredColumnWidth = 150
        Me.dgNodes.ReadOnly = True
        Me.dgNodes.RowHeadersVisible = False
        Me.dgNodes.Size = New System.Drawing.Size(456, 162)
        Me.dgNodes.TabIndex = 1
        Me.dgNodes.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.TableStyleForNode})
        Me.ttStatistics.SetToolTip(Me.dgNodes, "List of nodes with number of messages (errors and warnings)")
        '
        'TableStyleForNode
        '
        Me.TableStyleForNode.AllowSorting = False
        Me.TableStyleForNode.DataGrid = Me.dgNodes
        Me.TableStyleForNode.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.ColumnForName, Me.ColumnForErrors, Me.ColumnForWarnings, Me.ColumnForInfos, Me.ColumnForStatuses})
        Me.TableStyleForNode.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.TableStyleForNode.MappingName = "Node"
        Me.TableStyleForNode.ReadOnly = True
        Me.TableStyleForNode.RowHeadersVisible = False
        '
        'ColumnForName
        '
        Me.ColumnForName.Format = ""
        Me.ColumnForName.FormatInfo = Nothing
        Me.ColumnForName.HeaderText = "Name"
        Me.ColumnForName.MappingName = "Name"
        Me.ColumnForName.Width = 150
        '
        'ColumnForErrors
        '
        Me.ColumnForErrors.Format = ""
        Me.ColumnForErrors.FormatInfo = Nothing
        Me.ColumnForErrors.HeaderText = "Errors"
        Me.ColumnForErrors.MappingName = "Errors"
        Me.ColumnForErrors.Width = 75
        '
        'ColumnForWarnings
        '
        Me.ColumnForWarnings.Format = ""
        Me.ColumnForWarnings.FormatInfo = Nothing
        Me.ColumnForWarnings.HeaderText = "Warnings"
        Me.ColumnForWarnings.MappingName = "Warnings"
        Me.ColumnForWarnings.Width = 75
        '
        'ColumnForInfos
        '
        Me.ColumnForInfos.Format = ""
        Me.ColumnForInfos.FormatInfo = Nothing
        Me.ColumnForInfos.HeaderText = "Infos"
        Me.ColumnForInfos.MappingName = "Infos"
        Me.ColumnForInfos.Width = 75
        '
        'ColumnForStatuses
        '
        Me.ColumnForStatuses.Format = ""
        Me.ColumnForStatuses.FormatInfo = Nothing
        Me.ColumnForStatuses.HeaderText = "Statuses"
        Me.ColumnForStatuses.MappingName = "Statuses"
        Me.ColumnForStatuses.Width = 75
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dgMessage)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.dgNodes)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(456, 328)
        Me.Panel1.TabIndex = 2
        '
        'dgMessage
        '
        Me.dgMessage.AllowNavigation = False
        Me.dgMessage.AllowSorting = False
        Me.dgMessage.CaptionText = "Messages"
        Me.dgMessage.DataMember = ""
        Me.dgMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgMessage.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgMessage.Location = New System.Drawing.Point(0, 165)
        Me.dgMessage.Name = "dgMessage"
        Me.dgMessage.PreferredColumnWidth = 150
        Me.dgMessage.ReadOnly = True
        Me.dgMessage.RowHeadersVisible = False
        Me.dgMessage.SelectionBackColor = System.Drawing.SystemColors.Window
        Me.dgMessage.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.dgMessage.Size = New System.Drawing.Size(456, 163)
        Me.dgMessage.TabIndex = 2
        Me.ttStatistics.SetToolTip(Me.dgMessage, "List of messages in given node with descriptions")
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 162)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(456, 3)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(376, 368)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 32)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.ttStatistics.SetToolTip(Me.btnClose, "Close dialog")
        '
        'tabStatsAndReports
        '
        Me.tabStatsAndReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabStatsAndReports.Controls.Add(Me.tabStatistics)
        Me.tabStatsAndReports.Controls.Add(Me.tabAdded)
        Me.tabStatsAndReports.Controls.Add(Me.tabDeleted)
        Me.tabStatsAndReports.ItemSize = New System.Drawing.Size(0, 18)
        Me.tabStatsAndReports.Location = New System.Drawing.Point(8, 8)
        Me.tabStatsAndReports.Name = "tabStatsAndReports"
        Me.tabStatsAndReports.SelectedIndex = 0
        Me.tabStatsAndReports.Size = New System.Drawing.Size(464, 352)
        Me.tabStatsAndReports.TabIndex = 3
        '
        'tabStatistics
        '
        Me.tabStatistics.Controls.Add(Me.Panel1)
        Me.tabStatistics.Location = New System.Drawing.Point(4, 22)
        Me.tabStatistics.Name = "tabStatistics"
        Me.tabStatistics.Size = New System.Drawing.Size(456, 326)
        Me.tabStatistics.TabIndex = 0
        Me.tabStatistics.Text = "Statistics"
        Me.tabStatistics.ToolTipText = "Statistics from log"
        '
        'tabAdded
        '
        Me.tabAdded.Controls.Add(Me.lvAdded)
        Me.tabAdded.Location = New System.Drawing.Point(4, 22)
        Me.tabAdded.Name = "tabAdded"
        Me.tabAdded.Size = New System.Drawing.Size(456, 326)
        Me.tabAdded.TabIndex = 1
        Me.tabAdded.Text = "Added Objects"
        Me.tabAdded.ToolTipText = "Added objects report"
        '
        'lvAdded
        '
        Me.lvAdded.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAdded.GridLines = True
        Me.lvAdded.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAdded.Location = New System.Drawing.Point(0, 0)
        Me.lvAdded.MultiSelect = False
        Me.lvAdded.Name = "lvAdded"
        Me.lvAdded.Size = New System.Drawing.Size(456, 326)
        Me.lvAdded.TabIndex = 0
        Me.ttStatistics.SetToolTip(Me.lvAdded, "List of added objects")
        Me.lvAdded.View = System.Windows.Forms.View.Details
        '
        'tabDeleted
        '
        Me.tabDeleted.Controls.Add(Me.lvDeleted)
        Me.tabDeleted.Location = New System.Drawing.Point(4, 22)
        Me.tabDeleted.Name = "tabDeleted"
        Me.tabDeleted.Size = New System.Drawing.Size(456, 326)
        Me.tabDeleted.TabIndex = 2
        Me.tabDeleted.Text = "Deleted Objects"
        Me.tabDeleted.ToolTipText = "Objects to be deleted report"
        '
        'lvDeleted
        '
        Me.lvDeleted.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDeleted.GridLines = True
        Me.lvDeleted.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvDeleted.Location = New System.Drawing.Point(0, 0)
        Me.lvDeleted.MultiSelect = False
        Me.lvDeleted.Name = "lvDeleted"
        Me.lvDeleted.Size = New System.Drawing.Size(456, 326)
        Me.lvDeleted.TabIndex = 1
        Me.ttStatistics.SetToolTip(Me.lvDeleted, "List of objects to be deleted")
        Me.lvDeleted.View = System.Windows.Forms.View.Details
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(280, 368)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 32)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "Save"
        Me.ttStatistics.SetToolTip(Me.btnSave, "Save current report or statistics")
        '
        'Statistics
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ClientSize = New System.Drawing.Size(482, 408)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.tabStatsAndReports)
        Me.Controls.Add(Me.btnClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Statistics"
        Me.ShowInTaskbar = False
        Me.Text = "LANMELIX Statistics"
        CType(Me.dgNodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStatsAndReports.ResumeLayout(False)
        Me.tabStatistics.ResumeLayout(False)
        Me.tabAdded.ResumeLayout(False)
        Me.tabDeleted.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tabStatistics As System.Windows.Forms.TabPage
    Friend WithEvents tabAdded As System.Windows.Forms.TabPage
    Friend WithEvents tabDeleted As System.Windows.Forms.TabPage
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tabStatsAndReports As System.Windows.Forms.TabControl
    Friend WithEvents lvAdded As System.Windows.Forms.ListView
    Friend WithEvents lvDeleted As System.Windows.Forms.ListView
    Friend WithEvents ttStatistics As System.Windows.Forms.ToolTip
End Class
