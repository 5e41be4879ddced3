<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MatchFields
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbClass As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnAddOne As System.Windows.Forms.Button
    Friend WithEvents btnRemoveOne As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents lvAllFields As System.Windows.Forms.ListView
    Friend WithEvents lvMatchFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkUseIDBlock As System.Windows.Forms.CheckBox
    Friend WithEvents ttMatchFields As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbClass = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lvAllFields = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lvMatchFields = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.btnAddOne = New System.Windows.Forms.Button
        Me.btnRemoveOne = New System.Windows.Forms.Button
        Me.btnAddAll = New System.Windows.Forms.Button
        Me.btnRemoveAll = New System.Windows.Forms.Button
        Me.chkUseIDBlock = New System.Windows.Forms.CheckBox
        Me.ttMatchFields = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(372, 284)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 28)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.ttMatchFields.SetToolTip(Me.btnOK, "Confirm changes")
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(456, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.ttMatchFields.SetToolTip(Me.btnCancel, "Cancel changes")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Class:"
        '
        'cbClass
        '
        Me.cbClass.Location = New System.Drawing.Point(52, 8)
        Me.cbClass.Name = "cbClass"
        Me.cbClass.Size = New System.Drawing.Size(188, 21)
        Me.cbClass.TabIndex = 3
        Me.ttMatchFields.SetToolTip(Me.cbClass, "List of objects classes")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "All fields"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(324, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(164, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fields for matching"
        '
        'lvAllFields
        '
        Me.lvAllFields.BackColor = System.Drawing.SystemColors.Window
        Me.lvAllFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvAllFields.FullRowSelect = True
        Me.lvAllFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvAllFields.HideSelection = False
        Me.lvAllFields.Location = New System.Drawing.Point(12, 60)
        Me.lvAllFields.MultiSelect = False
        Me.lvAllFields.Name = "lvAllFields"
        Me.lvAllFields.Size = New System.Drawing.Size(208, 204)
        Me.lvAllFields.TabIndex = 6
        Me.ttMatchFields.SetToolTip(Me.lvAllFields, "List of all available field to choose for matching")
        Me.lvAllFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 204
        '
        'lvMatchFields
        '
        Me.lvMatchFields.BackColor = System.Drawing.SystemColors.Window
        Me.lvMatchFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvMatchFields.FullRowSelect = True
        Me.lvMatchFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvMatchFields.HideSelection = False
        Me.lvMatchFields.Location = New System.Drawing.Point(324, 60)
        Me.lvMatchFields.MultiSelect = False
        Me.lvMatchFields.Name = "lvMatchFields"
        Me.lvMatchFields.Size = New System.Drawing.Size(208, 204)
        Me.lvMatchFields.TabIndex = 7
        Me.ttMatchFields.SetToolTip(Me.lvMatchFields, "List of fields for matching")
        Me.lvMatchFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Width = 204
        '
        'btnAddOne
        '
        Me.btnAddOne.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddOne.Location = New System.Drawing.Point(236, 92)
        Me.btnAddOne.Name = "btnAddOne"
        Me.btnAddOne.Size = New System.Drawing.Size(76, 24)
        Me.btnAddOne.TabIndex = 8
        Me.btnAddOne.Text = ">"
        Me.ttMatchFields.SetToolTip(Me.btnAddOne, "Add one field")
        '
        'btnRemoveOne
        '
        Me.btnRemoveOne.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveOne.Location = New System.Drawing.Point(236, 132)
        Me.btnRemoveOne.Name = "btnRemoveOne"
        Me.btnRemoveOne.Size = New System.Drawing.Size(76, 24)
        Me.btnRemoveOne.TabIndex = 9
        Me.btnRemoveOne.Text = "<"
        Me.ttMatchFields.SetToolTip(Me.btnRemoveOne, "Remove one field")
        '
        'btnAddAll
        '
        Me.btnAddAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddAll.Location = New System.Drawing.Point(236, 172)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(76, 24)
        Me.btnAddAll.TabIndex = 10
        Me.btnAddAll.Text = "Add All"
        Me.ttMatchFields.SetToolTip(Me.btnAddAll, "Add all fields")
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveAll.Location = New System.Drawing.Point(236, 212)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(76, 24)
        Me.btnRemoveAll.TabIndex = 11
        Me.btnRemoveAll.Text = "Remove All"
        Me.ttMatchFields.SetToolTip(Me.btnRemoveAll, "Remove all fields")
        '
        'chkUseIDBlock
        '
        Me.chkUseIDBlock.Checked = True
        Me.chkUseIDBlock.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseIDBlock.Location = New System.Drawing.Point(12, 288)
        Me.chkUseIDBlock.Name = "chkUseIDBlock"
        Me.chkUseIDBlock.Size = New System.Drawing.Size(152, 16)
        Me.chkUseIDBlock.TabIndex = 12
        Me.chkUseIDBlock.Text = "Use IDBlock Fields"
        Me.ttMatchFields.SetToolTip(Me.chkUseIDBlock, "If this checkbox is checked, LANMELIX will use ID Block fields for matching")
        '
        'frMatchFields
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(546, 324)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkUseIDBlock)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.btnRemoveOne)
        Me.Controls.Add(Me.btnAddOne)
        Me.Controls.Add(Me.lvMatchFields)
        Me.Controls.Add(Me.lvAllFields)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbClass)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frMatchFields"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Set fields for matching"
        Me.ResumeLayout(False)

    End Sub
End Class
