<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionAsk
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lbMain As System.Windows.Forms.Label
    Friend WithEvents lbObject As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lvObjFlds As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cbActions As System.Windows.Forms.ComboBox
    Friend WithEvents cbAll As System.Windows.Forms.CheckBox
    Public WithEvents Message As System.Windows.Forms.TextBox
    Friend WithEvents ttActionAsk As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActionAsk))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lbMain = New System.Windows.Forms.Label
        Me.lbObject = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lvObjFlds = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.cbActions = New System.Windows.Forms.ComboBox
        Me.cbAll = New System.Windows.Forms.CheckBox
        Me.Message = New System.Windows.Forms.TextBox
        Me.ttActionAsk = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(175, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.ttActionAsk.SetToolTip(Me.btnOK, "Choose action")
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(263, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.ttActionAsk.SetToolTip(Me.btnCancel, "Cancel")
        '
        'lbMain
        '
        Me.lbMain.Location = New System.Drawing.Point(66, 8)
        Me.lbMain.Name = "lbMain"
        Me.lbMain.Size = New System.Drawing.Size(262, 28)
        Me.lbMain.TabIndex = 6
        Me.lbMain.Text = "Select action for event"
        Me.lbMain.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lbObject
        '
        Me.lbObject.Location = New System.Drawing.Point(7, 168)
        Me.lbObject.Name = "lbObject"
        Me.lbObject.Size = New System.Drawing.Size(227, 15)
        Me.lbObject.TabIndex = 7
        Me.lbObject.Text = "Object of class "
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(15, 15)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(43, 46)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'lvObjFlds
        '
        Me.lvObjFlds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvObjFlds.FullRowSelect = True
        Me.lvObjFlds.GridLines = True
        Me.lvObjFlds.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvObjFlds.Location = New System.Drawing.Point(7, 188)
        Me.lvObjFlds.MultiSelect = False
        Me.lvObjFlds.Name = "lvObjFlds"
        Me.lvObjFlds.Size = New System.Drawing.Size(329, 129)
        Me.lvObjFlds.TabIndex = 1
        Me.ttActionAsk.SetToolTip(Me.lvObjFlds, "Attributes for processed objects")
        Me.lvObjFlds.UseCompatibleStateImageBehavior = False
        Me.lvObjFlds.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Field name"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Field value"
        Me.ColumnHeader2.Width = 205
        '
        'cbActions
        '
        Me.cbActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbActions.Location = New System.Drawing.Point(66, 40)
        Me.cbActions.Name = "cbActions"
        Me.cbActions.Size = New System.Drawing.Size(168, 21)
        Me.cbActions.TabIndex = 0
        Me.ttActionAsk.SetToolTip(Me.cbActions, "List of allowed actions")
        '
        'cbAll
        '
        Me.cbAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAll.Location = New System.Drawing.Point(11, 332)
        Me.cbAll.Name = "cbAll"
        Me.cbAll.Size = New System.Drawing.Size(146, 22)
        Me.cbAll.TabIndex = 11
        Me.cbAll.Text = "Apply for all"
        Me.ttActionAsk.SetToolTip(Me.cbAll, "Apply chosen action for all objects of the same class")
        '
        'Message
        '
        Me.Message.BackColor = System.Drawing.SystemColors.Control
        Me.Message.Location = New System.Drawing.Point(7, 68)
        Me.Message.Multiline = True
        Me.Message.Name = "Message"
        Me.Message.ReadOnly = True
        Me.Message.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Message.Size = New System.Drawing.Size(329, 92)
        Me.Message.TabIndex = 12
        Me.ttActionAsk.SetToolTip(Me.Message, "Error message from LANMELIX")
        '
        'ActionAsk
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(342, 364)
        Me.ControlBox = False
        Me.Controls.Add(Me.Message)
        Me.Controls.Add(Me.cbAll)
        Me.Controls.Add(Me.cbActions)
        Me.Controls.Add(Me.lvObjFlds)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lbObject)
        Me.Controls.Add(Me.lbMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ActionAsk"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Asking for Action"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
