Partial Public Class DocList
    Inherits System.Windows.Forms.UserControl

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
    Friend WithEvents lvDocs As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents contextDocList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents titlePanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnChangeDocument As System.Windows.Forms.Button
    Friend WithEvents ttDocList As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.titlePanel = New System.Windows.Forms.Panel()
        Me.lvDocs = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.contextDocList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ttDocList = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnChangeDocument = New System.Windows.Forms.Button()
        Me.titlePanel.SuspendLayout()
        Me.contextDocList.SuspendLayout()
        Me.SuspendLayout()
        '
        'titlePanel
        '
        Me.titlePanel.BackColor = System.Drawing.SystemColors.Control
        Me.titlePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.titlePanel.Controls.Add(Me.btnChangeDocument)
        Me.titlePanel.Controls.Add(Me.lblTitle)
        Me.titlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.titlePanel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.titlePanel.Location = New System.Drawing.Point(0, 0)
        Me.titlePanel.Name = "titlePanel"
        Me.titlePanel.Size = New System.Drawing.Size(219, 30)
        Me.titlePanel.TabIndex = 1
        '
        'lvDocs
        '
        Me.lvDocs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader1})
        Me.lvDocs.ContextMenuStrip = Me.contextDocList
        Me.lvDocs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDocs.FullRowSelect = True
        Me.lvDocs.GridLines = True
        Me.lvDocs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvDocs.HideSelection = False
        Me.lvDocs.Location = New System.Drawing.Point(0, 30)
        Me.lvDocs.MultiSelect = False
        Me.lvDocs.Name = "lvDocs"
        Me.lvDocs.Size = New System.Drawing.Size(219, 120)
        Me.lvDocs.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvDocs.TabIndex = 2
        Me.ttDocList.SetToolTip(Me.lvDocs, "Documents list")
        Me.lvDocs.UseCompatibleStateImageBehavior = False
        Me.lvDocs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Document ID"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "File name"
        Me.ColumnHeader1.Width = 100
        '
        'contextDocList
        '
        Me.contextDocList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeToolStripMenuItem})
        Me.contextDocList.Name = "contextDocList"
        Me.contextDocList.Size = New System.Drawing.Size(174, 26)
        '
        'ChangeToolStripMenuItem
        '
        Me.ChangeToolStripMenuItem.Name = "ChangeToolStripMenuItem"
        Me.ChangeToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ChangeToolStripMenuItem.Text = "Change document"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(10, 7)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(61, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Documents"
        '
        'btnChangeDocument
        '
        Me.btnChangeDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnChangeDocument.Location = New System.Drawing.Point(90, 3)
        Me.btnChangeDocument.Name = "btnChangeDocument"
        Me.btnChangeDocument.Size = New System.Drawing.Size(90, 20)
        Me.btnChangeDocument.TabIndex = 1
        Me.btnChangeDocument.Text = "Change document"
        Me.btnChangeDocument.UseVisualStyleBackColor = True
        '
        'DocList
        '
        Me.Controls.Add(Me.lvDocs)
        Me.Controls.Add(Me.titlePanel)
        Me.Name = "DocList"
        Me.Size = New System.Drawing.Size(219, 150)
        Me.ttDocList.SetToolTip(Me, "Documents list")
        Me.titlePanel.ResumeLayout(False)
        Me.titlePanel.PerformLayout()
        Me.contextDocList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
