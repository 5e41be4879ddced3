Partial Class ErrorDialog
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCont As System.Windows.Forms.Button
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Details As System.Windows.Forms.TextBox
    Public WithEvents Message As System.Windows.Forms.RichTextBox
    Friend WithEvents ttErrDialog As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorDialog))
        Me.Details = New System.Windows.Forms.TextBox
        Me.btnCont = New System.Windows.Forms.Button
        Me.btnAbort = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Message = New System.Windows.Forms.RichTextBox
        Me.ttErrDialog = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Details
        '
        Me.Details.BackColor = System.Drawing.SystemColors.Control
        Me.Details.Location = New System.Drawing.Point(8, 96)
        Me.Details.Multiline = True
        Me.Details.Name = "Details"
        Me.Details.ReadOnly = True
        Me.Details.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Details.Size = New System.Drawing.Size(560, 136)
        Me.Details.TabIndex = 1
        Me.ttErrDialog.SetToolTip(Me.Details, "Detailed description of problem")
        '
        'btnCont
        '
        Me.btnCont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCont.Location = New System.Drawing.Point(213, 240)
        Me.btnCont.Name = "btnCont"
        Me.btnCont.Size = New System.Drawing.Size(64, 24)
        Me.btnCont.TabIndex = 2
        Me.btnCont.Text = "&Continue"
        Me.ttErrDialog.SetToolTip(Me.btnCont, "Continue work with LANMELIX")
        '
        'btnAbort
        '
        Me.btnAbort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAbort.Location = New System.Drawing.Point(301, 240)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(64, 24)
        Me.btnAbort.TabIndex = 3
        Me.btnAbort.Text = "&Abort"
        Me.ttErrDialog.SetToolTip(Me.btnAbort, "Abort LANMELIX")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Detailed description:"
        '
        'Message
        '
        Me.Message.BackColor = System.Drawing.SystemColors.Control
        Me.Message.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Message.Location = New System.Drawing.Point(64, 12)
        Me.Message.Name = "Message"
        Me.Message.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.Message.Size = New System.Drawing.Size(504, 60)
        Me.Message.TabIndex = 6
        Me.Message.Text = ""
        Me.ttErrDialog.SetToolTip(Me.Message, "Error message from LANMELIX")
        '
        'ErrorDialog
        '
        Me.AcceptButton = Me.btnCont
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnAbort
        Me.ClientSize = New System.Drawing.Size(578, 271)
        Me.ControlBox = False
        Me.Controls.Add(Me.Message)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.btnCont)
        Me.Controls.Add(Me.Details)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "ErrorDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Error"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
