Partial Class MainTabs
    Inherits System.Windows.Forms.Form

    'Dieses Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbNodes As System.Windows.Forms.TabControl
    Friend WithEvents lbInput As System.Windows.Forms.Label
    Friend WithEvents lbConfig As System.Windows.Forms.Label
    Friend WithEvents lbOutput As System.Windows.Forms.Label
    Friend WithEvents lbLog As System.Windows.Forms.Label
    Friend WithEvents txConfig As System.Windows.Forms.TextBox
    Friend WithEvents txInput As System.Windows.Forms.TextBox
    Friend WithEvents txOutput As System.Windows.Forms.TextBox
    Friend WithEvents txLog As System.Windows.Forms.TextBox
    Friend WithEvents chkTobis As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdateObjects As System.Windows.Forms.CheckBox
    Friend WithEvents btStatGen As System.Windows.Forms.Button
    Friend WithEvents ttMainTabs As System.Windows.Forms.ToolTip
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tbNodes = New System.Windows.Forms.TabControl
        Me.lbInput = New System.Windows.Forms.Label
        Me.lbConfig = New System.Windows.Forms.Label
        Me.lbOutput = New System.Windows.Forms.Label
        Me.lbLog = New System.Windows.Forms.Label
        Me.txConfig = New System.Windows.Forms.TextBox
        Me.txInput = New System.Windows.Forms.TextBox
        Me.txOutput = New System.Windows.Forms.TextBox
        Me.txLog = New System.Windows.Forms.TextBox
        Me.chkTobis = New System.Windows.Forms.CheckBox
        Me.chkUpdateObjects = New System.Windows.Forms.CheckBox
        Me.btStatGen = New System.Windows.Forms.Button
        Me.ttMainTabs = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'tbNodes
        '
        Me.tbNodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbNodes.Location = New System.Drawing.Point(0, 96)
        Me.tbNodes.Name = "tbNodes"
        Me.tbNodes.SelectedIndex = 0
        Me.tbNodes.ShowToolTips = True
        Me.tbNodes.Size = New System.Drawing.Size(880, 520)
        Me.tbNodes.TabIndex = 0
        '
        'lbInput
        '
        Me.lbInput.Location = New System.Drawing.Point(6, 28)
        Me.lbInput.Name = "lbInput"
        Me.lbInput.Size = New System.Drawing.Size(41, 15)
        Me.lbInput.TabIndex = 1
        Me.lbInput.Text = "Input:"
        '
        'lbConfig
        '
        Me.lbConfig.Location = New System.Drawing.Point(6, 8)
        Me.lbConfig.Name = "lbConfig"
        Me.lbConfig.Size = New System.Drawing.Size(41, 14)
        Me.lbConfig.TabIndex = 2
        Me.lbConfig.Text = "Config:"
        '
        'lbOutput
        '
        Me.lbOutput.Location = New System.Drawing.Point(6, 50)
        Me.lbOutput.Name = "lbOutput"
        Me.lbOutput.Size = New System.Drawing.Size(41, 14)
        Me.lbOutput.TabIndex = 3
        Me.lbOutput.Text = "Output"
        '
        'lbLog
        '
        Me.lbLog.Location = New System.Drawing.Point(6, 72)
        Me.lbLog.Name = "lbLog"
        Me.lbLog.Size = New System.Drawing.Size(41, 14)
        Me.lbLog.TabIndex = 4
        Me.lbLog.Text = "Log:"
        '
        'txConfig
        '
        Me.txConfig.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txConfig.Location = New System.Drawing.Point(53, 5)
        Me.txConfig.Name = "txConfig"
        Me.txConfig.ReadOnly = True
        Me.txConfig.Size = New System.Drawing.Size(407, 20)
        Me.txConfig.TabIndex = 10
        Me.txConfig.Text = ""
        Me.ttMainTabs.SetToolTip(Me.txConfig, "Path for configuration file")
        '
        'txInput
        '
        Me.txInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txInput.Location = New System.Drawing.Point(53, 26)
        Me.txInput.Name = "txInput"
        Me.txInput.ReadOnly = True
        Me.txInput.Size = New System.Drawing.Size(407, 20)
        Me.txInput.TabIndex = 11
        Me.txInput.Text = ""
        Me.ttMainTabs.SetToolTip(Me.txInput, "Path for input file")
        '
        'txOutput
        '
        Me.txOutput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txOutput.Location = New System.Drawing.Point(53, 47)
        Me.txOutput.Name = "txOutput"
        Me.txOutput.ReadOnly = True
        Me.txOutput.Size = New System.Drawing.Size(407, 20)
        Me.txOutput.TabIndex = 12
        Me.txOutput.Text = ""
        Me.ttMainTabs.SetToolTip(Me.txOutput, "Path for output file")
        '
        'txLog
        '
        Me.txLog.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txLog.Location = New System.Drawing.Point(53, 69)
        Me.txLog.Name = "txLog"
        Me.txLog.ReadOnly = True
        Me.txLog.Size = New System.Drawing.Size(407, 20)
        Me.txLog.TabIndex = 13
        Me.txLog.Text = ""
        Me.ttMainTabs.SetToolTip(Me.txLog, "Path for log file")
        '
        'chkTobis
        '
        Me.chkTobis.Enabled = False
        Me.chkTobis.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTobis.Location = New System.Drawing.Point(475, 15)
        Me.chkTobis.Name = "chkTobis"
        Me.chkTobis.Size = New System.Drawing.Size(183, 23)
        Me.chkTobis.TabIndex = 14
        Me.chkTobis.Text = "Use &TOBIS"
        Me.ttMainTabs.SetToolTip(Me.chkTobis, "If this checkbox is checked, LANMELIX is working with TOBIS")
        '
        'chkUpdateObjects
        '
        Me.chkUpdateObjects.Enabled = False
        Me.chkUpdateObjects.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUpdateObjects.Location = New System.Drawing.Point(475, 38)
        Me.chkUpdateObjects.Name = "chkUpdateObjects"
        Me.chkUpdateObjects.Size = New System.Drawing.Size(219, 23)
        Me.chkUpdateObjects.TabIndex = 15
        Me.chkUpdateObjects.Text = "&Objects in DB can be modified"
        Me.ttMainTabs.SetToolTip(Me.chkUpdateObjects, "If this checkbox is checked, objects in database can be modified")
        '
        'btStatGen
        '
        Me.btStatGen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btStatGen.Location = New System.Drawing.Point(712, 24)
        Me.btStatGen.Name = "btStatGen"
        Me.btStatGen.Size = New System.Drawing.Size(136, 32)
        Me.btStatGen.TabIndex = 16
        Me.btStatGen.Text = "Show statistics"
        Me.ttMainTabs.SetToolTip(Me.btStatGen, "Statistics and reports for added and deleted objects")
        '
        'frMainTabs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(880, 614)
        Me.Controls.Add(Me.btStatGen)
        Me.Controls.Add(Me.chkTobis)
        Me.Controls.Add(Me.txLog)
        Me.Controls.Add(Me.txOutput)
        Me.Controls.Add(Me.txInput)
        Me.Controls.Add(Me.txConfig)
        Me.Controls.Add(Me.lbLog)
        Me.Controls.Add(Me.lbOutput)
        Me.Controls.Add(Me.lbConfig)
        Me.Controls.Add(Me.lbInput)
        Me.Controls.Add(Me.tbNodes)
        Me.Controls.Add(Me.chkUpdateObjects)
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Name = "frMainTabs"
        Me.Text = "LANMELIX Pipeline Process"
        Me.ResumeLayout(False)

    End Sub

End Class
