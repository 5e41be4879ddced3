Option Strict On

Partial Class XmlValidUI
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtXMLFile As System.Windows.Forms.TextBox
    Friend WithEvents txtXSDFile As System.Windows.Forms.TextBox
    Friend WithEvents txtTargetNamespace As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents btnGetXMLFile As System.Windows.Forms.Button
    Friend WithEvents btnGetXSDFile As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmbTargetNamespace As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseTrgNmspForLANMELIX As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtXMLFile = New System.Windows.Forms.TextBox
        Me.txtXSDFile = New System.Windows.Forms.TextBox
        Me.txtTargetNamespace = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnValidate = New System.Windows.Forms.Button
        Me.btnGetXMLFile = New System.Windows.Forms.Button
        Me.btnGetXSDFile = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.cmbTargetNamespace = New System.Windows.Forms.ComboBox
        Me.chkUseTrgNmspForLANMELIX = New System.Windows.Forms.CheckBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtXMLFile
        '
        Me.txtXMLFile.Location = New System.Drawing.Point(124, 12)
        Me.txtXMLFile.Name = "txtXMLFile"
        Me.txtXMLFile.Size = New System.Drawing.Size(264, 20)
        Me.txtXMLFile.TabIndex = 0
        Me.txtXMLFile.Text = ""
        '
        'txtXSDFile
        '
        Me.txtXSDFile.Location = New System.Drawing.Point(124, 48)
        Me.txtXSDFile.Name = "txtXSDFile"
        Me.txtXSDFile.Size = New System.Drawing.Size(260, 20)
        Me.txtXSDFile.TabIndex = 1
        Me.txtXSDFile.Text = ""
        '
        'txtTargetNamespace
        '
        Me.txtTargetNamespace.Location = New System.Drawing.Point(124, 84)
        Me.txtTargetNamespace.Name = "txtTargetNamespace"
        Me.txtTargetNamespace.Size = New System.Drawing.Size(260, 20)
        Me.txtTargetNamespace.TabIndex = 2
        Me.txtTargetNamespace.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "XML File:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "XSD File:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Target Namespace: "
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(320, 132)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(124, 36)
        Me.btnValidate.TabIndex = 6
        Me.btnValidate.Text = "Validate"
        '
        'btnGetXMLFile
        '
        Me.btnGetXMLFile.Location = New System.Drawing.Point(396, 12)
        Me.btnGetXMLFile.Name = "btnGetXMLFile"
        Me.btnGetXMLFile.Size = New System.Drawing.Size(104, 20)
        Me.btnGetXMLFile.TabIndex = 7
        Me.btnGetXMLFile.Text = "Browse..."
        '
        'btnGetXSDFile
        '
        Me.btnGetXSDFile.Location = New System.Drawing.Point(396, 48)
        Me.btnGetXSDFile.Name = "btnGetXSDFile"
        Me.btnGetXSDFile.Size = New System.Drawing.Size(104, 20)
        Me.btnGetXSDFile.TabIndex = 8
        Me.btnGetXSDFile.Text = "Browse..."
        '
        'cmbTargetNamespace
        '
        Me.cmbTargetNamespace.Items.AddRange(New Object() {"http://schemas.example/LANMELIX/TDXMXMLConf_1.xsd", "http://schemas.example/LANMELIX/TDXMDBConfig_1.xsd", "http://schemas.example/LANMELIX/LANMELIXClassInfo_1.xsd"})
        Me.cmbTargetNamespace.Location = New System.Drawing.Point(124, 84)
        Me.cmbTargetNamespace.Name = "cmbTargetNamespace"
        Me.cmbTargetNamespace.Size = New System.Drawing.Size(264, 21)
        Me.cmbTargetNamespace.TabIndex = 9
        Me.cmbTargetNamespace.Visible = False
        '
        'chkUseTrgNmspForLANMELIX
        '
        Me.chkUseTrgNmspForLANMELIX.Location = New System.Drawing.Point(396, 84)
        Me.chkUseTrgNmspForLANMELIX.Name = "chkUseTrgNmspForLANMELIX"
        Me.chkUseTrgNmspForLANMELIX.Size = New System.Drawing.Size(192, 20)
        Me.chkUseTrgNmspForLANMELIX.TabIndex = 10
        Me.chkUseTrgNmspForLANMELIX.Text = "Use TargetNamespace for LANMELIX"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(456, 132)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(124, 36)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "Close"
        '
        'XMLValidUI
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(592, 182)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClose, Me.chkUseTrgNmspForLANMELIX, Me.cmbTargetNamespace, Me.btnGetXSDFile, Me.btnGetXMLFile, Me.btnValidate, Me.Label3, Me.Label2, Me.Label1, Me.txtTargetNamespace, Me.txtXSDFile, Me.txtXMLFile})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XMLValidUI"
        Me.Text = "XMLValidUI"
        Me.ResumeLayout(False)

    End Sub

End Class
