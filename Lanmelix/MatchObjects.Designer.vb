<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MatchObjects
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
    Friend WithEvents lvMatchObject As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvAttribs As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHead As System.Windows.Forms.Label
    Friend WithEvents lvInputObjAttr As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ttMatchObjects As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lvMatchObject = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblHead = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lvAttribs = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.lvInputObjAttr = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblClass = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ttMatchObjects = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lvMatchObject
        '
        Me.lvMatchObject.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvMatchObject.FullRowSelect = True
        Me.lvMatchObject.GridLines = True
        Me.lvMatchObject.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvMatchObject.HideSelection = False
        Me.lvMatchObject.Location = New System.Drawing.Point(468, 64)
        Me.lvMatchObject.MultiSelect = False
        Me.lvMatchObject.Name = "lvMatchObject"
        Me.lvMatchObject.Size = New System.Drawing.Size(220, 124)
        Me.lvMatchObject.TabIndex = 0
        Me.ttMatchObjects.SetToolTip(Me.lvMatchObject, "Founded objects")
        Me.lvMatchObject.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ObjectID"
        Me.ColumnHeader1.Width = 216
        '
        'lblHead
        '
        Me.lblHead.Location = New System.Drawing.Point(16, 16)
        Me.lblHead.Name = "lblHead"
        Me.lblHead.Size = New System.Drawing.Size(608, 16)
        Me.lblHead.TabIndex = 1
        Me.lblHead.Text = "lblHead"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(524, 340)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.ttMatchObjects.SetToolTip(Me.btnOK, "Choose object")
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(612, 340)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.ttMatchObjects.SetToolTip(Me.btnCancel, "Ignore object")
        '
        'lvAttribs
        '
        Me.lvAttribs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvAttribs.GridLines = True
        Me.lvAttribs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAttribs.Location = New System.Drawing.Point(12, 204)
        Me.lvAttribs.MultiSelect = False
        Me.lvAttribs.Name = "lvAttribs"
        Me.lvAttribs.Size = New System.Drawing.Size(676, 124)
        Me.lvAttribs.TabIndex = 4
        Me.ttMatchObjects.SetToolTip(Me.lvAttribs, "Attributes of founded object")
        Me.lvAttribs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Attribute Name"
        Me.ColumnHeader2.Width = 180
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Attribute Value"
        Me.ColumnHeader3.Width = 180
        '
        'lvInputObjAttr
        '
        Me.lvInputObjAttr.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvInputObjAttr.GridLines = True
        Me.lvInputObjAttr.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvInputObjAttr.Location = New System.Drawing.Point(12, 64)
        Me.lvInputObjAttr.MultiSelect = False
        Me.lvInputObjAttr.Name = "lvInputObjAttr"
        Me.lvInputObjAttr.Size = New System.Drawing.Size(404, 124)
        Me.lvInputObjAttr.TabIndex = 5
        Me.ttMatchObjects.SetToolTip(Me.lvInputObjAttr, "Object to be found")
        Me.lvInputObjAttr.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Attribute Name"
        Me.ColumnHeader4.Width = 180
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Attribute Value"
        Me.ColumnHeader5.Width = 180
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Class:"
        '
        'lblClass
        '
        Me.lblClass.Location = New System.Drawing.Point(60, 40)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(248, 16)
        Me.lblClass.TabIndex = 7
        Me.ttMatchObjects.SetToolTip(Me.lblClass, "Object class")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(424, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 28)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "=>"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(472, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Choose object:"
        '
        'frMatchObjects
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(698, 376)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvInputObjAttr)
        Me.Controls.Add(Me.lvAttribs)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblHead)
        Me.Controls.Add(Me.lvMatchObject)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frMatchObjects"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Asking for Object to Match"
        Me.ResumeLayout(False)

    End Sub

End Class
