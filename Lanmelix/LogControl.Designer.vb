Partial Class LogControl
    Inherits UserControl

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
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents chCurrObj As System.Windows.Forms.CheckBox
    Friend WithEvents ttLog As System.Windows.Forms.ToolTip
    Friend WithEvents ilLog As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LogControl))
        Me.labTitle = New System.Windows.Forms.Label()
        Me.chCurrObj = New System.Windows.Forms.CheckBox()
        Me.ttLog = New System.Windows.Forms.ToolTip(Me.components)
        Me.ilLog = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'labTitle
        '
        Me.labTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labTitle.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.labTitle.Location = New System.Drawing.Point(0, 0)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.Size = New System.Drawing.Size(200, 18)
        Me.labTitle.TabIndex = 3
        Me.labTitle.Text = "Log entries"
        '
        'chCurrObj
        '
        Me.chCurrObj.Checked = True
        Me.chCurrObj.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chCurrObj.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chCurrObj.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.chCurrObj.Location = New System.Drawing.Point(208, 0)
        Me.chCurrObj.Name = "chCurrObj"
        Me.chCurrObj.Size = New System.Drawing.Size(168, 18)
        Me.chCurrObj.TabIndex = 4
        Me.chCurrObj.Text = "for current object only"
        Me.ttLog.SetToolTip(Me.chCurrObj, "If this checkbox is checked, only messages for current object will be showing")
        Me.ttLog.ShowAlways = True
        '
        'ilLog
        '
        Me.ilLog.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilLog.Images.AddRange(New Image() {SystemIcons.Warning.ToBitmap, SystemIcons.Error.ToBitmap, SystemIcons.Information.ToBitmap})
        Me.ilLog.TransparentColor = System.Drawing.Color.Transparent
        '
        'LogControl
        '
        Me.Controls.Add(Me.chCurrObj)
        Me.Controls.Add(Me.labTitle)
        Me.Name = "LogControl"
        Me.Size = New System.Drawing.Size(376, 176)
        Me.ttLog.SetToolTip(Me, "List with messages from log file")
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
