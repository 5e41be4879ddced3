Partial Class AttributesControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lvAttrs As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvAttrs = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.txEdit = New System.Windows.Forms.TextBox()
        Me.sbTitle = New System.Windows.Forms.StatusBar()
        Me.sbpTtl = New System.Windows.Forms.StatusBarPanel()
        Me.ttAttribs = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.sbpTtl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvAttrs
        '
        Me.lvAttrs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvAttrs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAttrs.FullRowSelect = True
        Me.lvAttrs.GridLines = True
        Me.lvAttrs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAttrs.Location = New System.Drawing.Point(0, 20)
        Me.lvAttrs.MultiSelect = False
        Me.lvAttrs.Name = "lvAttrs"
        Me.lvAttrs.Size = New System.Drawing.Size(408, 284)
        Me.lvAttrs.TabIndex = 4
        Me.ttAttribs.SetToolTip(Me.lvAttrs, "Attributes list")
        Me.lvAttrs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Field name"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Field value"
        Me.ColumnHeader2.Width = 150
        '
        'txEdit
        '
        Me.txEdit.Location = New System.Drawing.Point(248, 280)
        Me.txEdit.Name = "txEdit"
        Me.txEdit.Size = New System.Drawing.Size(160, 20)
        Me.txEdit.TabIndex = 7
        Me.txEdit.Text = ""
        Me.txEdit.Visible = false
        '
        'sbTitle
        '
        Me.sbTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbTitle.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.sbTitle.Location = New System.Drawing.Point(0, 0)
        Me.sbTitle.Name = "sbTitle"
        Me.sbTitle.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpTtl})
        Me.sbTitle.ShowPanels = true
        Me.sbTitle.Size = New System.Drawing.Size(408, 20)
        Me.sbTitle.SizingGrip = false
        Me.sbTitle.TabIndex = 8
        '
        'sbpTtl
        '
        Me.sbpTtl.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpTtl.Width = 408
        '
        'AttributesControl
        '
        Me.Controls.Add(Me.txEdit)
        Me.Controls.Add(Me.lvAttrs)
        Me.Controls.Add(Me.sbTitle)
        Me.Name = "Attribs"
        Me.Size = New System.Drawing.Size(408, 304)
        CType(Me.sbpTtl,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents txEdit As System.Windows.Forms.TextBox
    Friend WithEvents sbpTtl As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbTitle As System.Windows.Forms.StatusBar
    Friend WithEvents ttAttribs As System.Windows.Forms.ToolTip

End Class
