<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenericUI
    Inherits Torvirio.Lanmelix.CommonUI

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected WithEvents HorizontalSplitter As System.Windows.Forms.Splitter
    Protected WithEvents ObjectAttributesList As Torvirio.Lanmelix.AttributesControl
    Protected WithEvents DocumentAttributesList As Torvirio.Lanmelix.AttributesControl

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ttGenericUI As System.Windows.Forms.ToolTip
    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ObjectAttributesList = New Torvirio.Lanmelix.AttributesControl
        Me.DocumentAttributesList = New Torvirio.Lanmelix.AttributesControl
        Me.HorizontalSplitter = New System.Windows.Forms.Splitter
        Me.ttGenericUI = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommonPanel
        '
        Me.CommonPanel.Controls.Add(Me.DocumentAttributesList)
        Me.CommonPanel.Controls.Add(Me.HorizontalSplitter)
        Me.CommonPanel.Controls.Add(Me.ObjectAttributesList)
        '
        'ObjectAttributesList
        '
        Me.ObjectAttributesList.Dock = System.Windows.Forms.DockStyle.Top
        Me.ObjectAttributesList.IsDirty = False
        Me.ObjectAttributesList.Location = New System.Drawing.Point(0, 0)
        Me.ObjectAttributesList.Name = "ObjectAttributesList"
        Me.ObjectAttributesList.Size = New System.Drawing.Size(573, 260)
        Me.ObjectAttributesList.TabIndex = 0
        Me.ObjectAttributesList.Title = ""
        Me.ObjectAttributesList.TitleVisible = True
        '
        'DocumentAttributesList
        '
        Me.DocumentAttributesList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentAttributesList.IsDirty = False
        Me.DocumentAttributesList.Location = New System.Drawing.Point(0, 263)
        Me.DocumentAttributesList.Name = "DocumentAttributesList"
        Me.DocumentAttributesList.Size = New System.Drawing.Size(573, 139)
        Me.DocumentAttributesList.TabIndex = 1
        Me.DocumentAttributesList.Title = ""
        Me.DocumentAttributesList.TitleVisible = True
        '
        'HorizontalSplitter
        '
        Me.HorizontalSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.HorizontalSplitter.Location = New System.Drawing.Point(0, 260)
        Me.HorizontalSplitter.MinExtra = 100
        Me.HorizontalSplitter.MinSize = 100
        Me.HorizontalSplitter.Name = "HorizontalSplitter"
        Me.HorizontalSplitter.Size = New System.Drawing.Size(573, 3)
        Me.HorizontalSplitter.TabIndex = 2
        Me.HorizontalSplitter.TabStop = False
        '
        'GenericUI
        '
        Me.Name = "GenericUI"
        Me.CommonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
