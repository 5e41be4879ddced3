Partial Class MatchUI
    Inherits CommonUI

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnObj As System.Windows.Forms.Panel
    Friend WithEvents pnDoc As System.Windows.Forms.Panel
    Friend WithEvents spHor As System.Windows.Forms.Splitter
    Friend WithEvents documentButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents gbDocActions As System.Windows.Forms.GroupBox
    Friend WithEvents rbDocIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents rbDocImport As System.Windows.Forms.RadioButton
    Friend WithEvents documentAttributesList As Torvirio.Lanmelix.AttributesControl
    Friend WithEvents splitterDocuments As System.Windows.Forms.Splitter
    Friend WithEvents objectAttributesList As Torvirio.Lanmelix.AttributesControl
    Friend WithEvents splitterObjects As System.Windows.Forms.Splitter
    Friend WithEvents pnObjBtns As System.Windows.Forms.Panel
    Friend WithEvents gbSiblings As System.Windows.Forms.GroupBox
    Friend WithEvents btSiblings As System.Windows.Forms.Button
    Friend WithEvents lbObjCls As System.Windows.Forms.Label
    Friend WithEvents cbSiblings As System.Windows.Forms.ComboBox
    Friend WithEvents btMatch As System.Windows.Forms.Button
    Friend WithEvents chShowUnm As System.Windows.Forms.CheckBox
    Friend WithEvents btNew As System.Windows.Forms.Button
    Friend WithEvents btMatchFields As System.Windows.Forms.Button
    Friend WithEvents ttMatchUI As System.Windows.Forms.ToolTip
    Friend WithEvents chGetSiblingsOnObjectSelected As System.Windows.Forms.CheckBox
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer. 
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.pnObj = New System.Windows.Forms.Panel
        Me.pnObjBtns = New System.Windows.Forms.Panel
        Me.btMatchFields = New System.Windows.Forms.Button
        Me.gbSiblings = New System.Windows.Forms.GroupBox
        Me.chGetSiblingsOnObjectSelected = New System.Windows.Forms.CheckBox
        Me.btSiblings = New System.Windows.Forms.Button
        Me.lbObjCls = New System.Windows.Forms.Label
        Me.cbSiblings = New System.Windows.Forms.ComboBox
        Me.btMatch = New System.Windows.Forms.Button
        Me.chShowUnm = New System.Windows.Forms.CheckBox
        Me.btNew = New System.Windows.Forms.Button
        Me.splitterObjects = New System.Windows.Forms.Splitter
        Me.objectAttributesList = New Torvirio.Lanmelix.AttributesControl
        Me.pnDoc = New System.Windows.Forms.Panel
        Me.documentButtonsPanel = New System.Windows.Forms.Panel
        Me.gbDocActions = New System.Windows.Forms.GroupBox
        Me.rbDocIgnore = New System.Windows.Forms.RadioButton
        Me.rbDocImport = New System.Windows.Forms.RadioButton
        Me.splitterDocuments = New System.Windows.Forms.Splitter
        Me.documentAttributesList = New Torvirio.Lanmelix.AttributesControl
        Me.spHor = New System.Windows.Forms.Splitter
        Me.ttMatchUI = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonPanel.SuspendLayout()
        Me.pnObj.SuspendLayout()
        Me.pnObjBtns.SuspendLayout()
        Me.gbSiblings.SuspendLayout()
        Me.pnDoc.SuspendLayout()
        Me.documentButtonsPanel.SuspendLayout()
        Me.gbDocActions.SuspendLayout()
        '
        'CommonPanel
        '
        Me.CommonPanel.Controls.Add(Me.spHor)
        Me.CommonPanel.Controls.Add(Me.pnDoc)
        Me.CommonPanel.Controls.Add(Me.pnObj)
        Me.CommonPanel.Name = "pnCommon"
        '
        'pnObj
        '
        Me.pnObj.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnObj.Controls.Add(Me.pnObjBtns)
        Me.pnObj.Controls.Add(Me.splitterObjects)
        Me.pnObj.Controls.Add(Me.objectAttributesList)
        Me.pnObj.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnObj.Location = New System.Drawing.Point(0, 0)
        Me.pnObj.Name = "pnObj"
        Me.pnObj.Size = New System.Drawing.Size(573, 260)
        Me.pnObj.TabIndex = 0
        '
        'pnObjBtns
        '
        Me.pnObjBtns.BackColor = System.Drawing.SystemColors.Control
        Me.pnObjBtns.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnObjBtns.Controls.Add(Me.btMatchFields)
        Me.pnObjBtns.Controls.Add(Me.gbSiblings)
        Me.pnObjBtns.Controls.Add(Me.btNew)
        Me.pnObjBtns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnObjBtns.Location = New System.Drawing.Point(303, 0)
        Me.pnObjBtns.Name = "pnObjBtns"
        Me.pnObjBtns.Size = New System.Drawing.Size(266, 256)
        Me.pnObjBtns.TabIndex = 14
        '
        'btMatchFields
        '
        Me.btMatchFields.BackColor = System.Drawing.SystemColors.Control
        Me.btMatchFields.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btMatchFields.Location = New System.Drawing.Point(16, 184)
        Me.btMatchFields.Name = "btMatchFields"
        Me.btMatchFields.Size = New System.Drawing.Size(128, 24)
        Me.btMatchFields.TabIndex = 8
        Me.btMatchFields.Text = "Fields for matching ..."
        Me.ttMatchUI.SetToolTip(Me.btMatchFields, "Choose fields to be used for matching by fields other than GUID and IDBlock")
        '
        'gbSiblings
        '
        Me.gbSiblings.Controls.Add(Me.chGetSiblingsOnObjectSelected)
        Me.gbSiblings.Controls.Add(Me.btSiblings)
        Me.gbSiblings.Controls.Add(Me.lbObjCls)
        Me.gbSiblings.Controls.Add(Me.cbSiblings)
        Me.gbSiblings.Controls.Add(Me.btMatch)
        Me.gbSiblings.Controls.Add(Me.chShowUnm)
        Me.gbSiblings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbSiblings.Location = New System.Drawing.Point(16, 8)
        Me.gbSiblings.Name = "gbSiblings"
        Me.gbSiblings.Size = New System.Drawing.Size(232, 136)
        Me.gbSiblings.TabIndex = 7
        Me.gbSiblings.TabStop = False
        Me.gbSiblings.Text = "Siblings"
        '
        'chGetSiblingsOnObjectSelected
        '
        Me.chGetSiblingsOnObjectSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chGetSiblingsOnObjectSelected.Location = New System.Drawing.Point(8, 16)
        Me.chGetSiblingsOnObjectSelected.Name = "chGetSiblingsOnObjectSelected"
        Me.chGetSiblingsOnObjectSelected.Size = New System.Drawing.Size(200, 16)
        Me.chGetSiblingsOnObjectSelected.TabIndex = 7
        Me.chGetSiblingsOnObjectSelected.Text = "Read siblings automatically"
        '
        'btSiblings
        '
        Me.btSiblings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btSiblings.BackColor = System.Drawing.SystemColors.Control
        Me.btSiblings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btSiblings.Location = New System.Drawing.Point(8, 40)
        Me.btSiblings.Name = "btSiblings"
        Me.btSiblings.Size = New System.Drawing.Size(120, 24)
        Me.btSiblings.TabIndex = 0
        Me.btSiblings.Text = "Read from HDoc"
        Me.ttMatchUI.SetToolTip(Me.btSiblings, "Read objects from HDoc DB")
        '
        'lbObjCls
        '
        Me.lbObjCls.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbObjCls.Location = New System.Drawing.Point(8, 80)
        Me.lbObjCls.Name = "lbObjCls"
        Me.lbObjCls.Size = New System.Drawing.Size(200, 16)
        Me.lbObjCls.TabIndex = 6
        '
        'cbSiblings
        '
        Me.cbSiblings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSiblings.BackColor = System.Drawing.SystemColors.Window
        Me.cbSiblings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSiblings.Location = New System.Drawing.Point(8, 104)
        Me.cbSiblings.Name = "cbSiblings"
        Me.cbSiblings.Size = New System.Drawing.Size(154, 21)
        Me.cbSiblings.TabIndex = 2
        Me.ttMatchUI.SetToolTip(Me.cbSiblings, "List of objects to match")
        '
        'btMatch
        '
        Me.btMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btMatch.BackColor = System.Drawing.SystemColors.Control
        Me.btMatch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btMatch.Location = New System.Drawing.Point(168, 104)
        Me.btMatch.Name = "btMatch"
        Me.btMatch.Size = New System.Drawing.Size(52, 24)
        Me.btMatch.TabIndex = 3
        Me.btMatch.Text = "Match"
        Me.ttMatchUI.SetToolTip(Me.btMatch, "Match current object")
        '
        'chShowUnm
        '
        Me.chShowUnm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chShowUnm.BackColor = System.Drawing.SystemColors.Control
        Me.chShowUnm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chShowUnm.Location = New System.Drawing.Point(136, 40)
        Me.chShowUnm.Name = "chShowUnm"
        Me.chShowUnm.Size = New System.Drawing.Size(80, 36)
        Me.chShowUnm.TabIndex = 1
        Me.chShowUnm.Text = "Show only unmatched"
        Me.ttMatchUI.SetToolTip(Me.chShowUnm, "If this checkbox is checked, only unmatched objects will be showing")
        '
        'btNew
        '
        Me.btNew.BackColor = System.Drawing.SystemColors.Control
        Me.btNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btNew.Location = New System.Drawing.Point(16, 152)
        Me.btNew.Name = "btNew"
        Me.btNew.Size = New System.Drawing.Size(128, 24)
        Me.btNew.TabIndex = 5
        Me.btNew.Text = "Match new object"
        Me.ttMatchUI.SetToolTip(Me.btNew, "Match object as new")
        '
        'spObj
        '
        Me.splitterObjects.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitterObjects.Location = New System.Drawing.Point(300, 0)
        Me.splitterObjects.MinExtra = 255
        Me.splitterObjects.Name = "spObj"
        Me.splitterObjects.Size = New System.Drawing.Size(3, 256)
        Me.splitterObjects.TabIndex = 1
        Me.splitterObjects.TabStop = False
        '
        'lvObjAttrs
        '
        Me.objectAttributesList.Dock = System.Windows.Forms.DockStyle.Left
        Me.objectAttributesList.IsDirty = False
        Me.objectAttributesList.Location = New System.Drawing.Point(0, 0)
        Me.objectAttributesList.Name = "lvObjAttrs"
        Me.objectAttributesList.Size = New System.Drawing.Size(300, 256)
        Me.objectAttributesList.TabIndex = 0
        Me.objectAttributesList.Title = ""
        Me.objectAttributesList.TitleVisible = True
        '
        'pnDoc
        '
        Me.pnDoc.BackColor = System.Drawing.SystemColors.Control
        Me.pnDoc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnDoc.Controls.Add(Me.documentButtonsPanel)
        Me.pnDoc.Controls.Add(Me.splitterDocuments)
        Me.pnDoc.Controls.Add(Me.documentAttributesList)
        Me.pnDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnDoc.Location = New System.Drawing.Point(0, 260)
        Me.pnDoc.Name = "pnDoc"
        Me.pnDoc.Size = New System.Drawing.Size(573, 142)
        Me.pnDoc.TabIndex = 1
        '
        'pnDocsBtns
        '
        Me.documentButtonsPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.documentButtonsPanel.Controls.Add(Me.gbDocActions)
        Me.documentButtonsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.documentButtonsPanel.Location = New System.Drawing.Point(303, 0)
        Me.documentButtonsPanel.Name = "pnDocsBtns"
        Me.documentButtonsPanel.Size = New System.Drawing.Size(266, 138)
        Me.documentButtonsPanel.TabIndex = 8
        Me.ttMatchUI.SetToolTip(Me.documentButtonsPanel, "Choose document action")
        '
        'gbDocActions
        '
        Me.gbDocActions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbDocActions.Controls.Add(Me.rbDocIgnore)
        Me.gbDocActions.Controls.Add(Me.rbDocImport)
        Me.gbDocActions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDocActions.Location = New System.Drawing.Point(16, 8)
        Me.gbDocActions.Name = "gbDocActions"
        Me.gbDocActions.Size = New System.Drawing.Size(160, 96)
        Me.gbDocActions.TabIndex = 4
        Me.gbDocActions.TabStop = False
        Me.gbDocActions.Text = "Document actions"
        '
        'rbDocIgnore
        '
        Me.rbDocIgnore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDocIgnore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDocIgnore.Location = New System.Drawing.Point(24, 56)
        Me.rbDocIgnore.Name = "rbDocIgnore"
        Me.rbDocIgnore.TabIndex = 3
        Me.rbDocIgnore.Text = "Ignore"
        '
        'rbDocImport
        '
        Me.rbDocImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDocImport.Checked = True
        Me.rbDocImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDocImport.Location = New System.Drawing.Point(24, 24)
        Me.rbDocImport.Name = "rbDocImport"
        Me.rbDocImport.TabIndex = 2
        Me.rbDocImport.TabStop = True
        Me.rbDocImport.Text = "Import"
        '
        'splitterDocuments
        '
        Me.splitterDocuments.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitterDocuments.Location = New System.Drawing.Point(300, 0)
        Me.splitterDocuments.MinExtra = 210
        Me.splitterDocuments.Name = "spDoc"
        Me.splitterDocuments.Size = New System.Drawing.Size(3, 138)
        Me.splitterDocuments.TabIndex = 9
        Me.splitterDocuments.TabStop = False
        '
        'lvDocAttrs
        '
        Me.documentAttributesList.Dock = System.Windows.Forms.DockStyle.Left
        Me.documentAttributesList.IsDirty = False
        Me.documentAttributesList.Location = New System.Drawing.Point(0, 0)
        Me.documentAttributesList.Name = "lvDocAttrs"
        Me.documentAttributesList.Size = New System.Drawing.Size(300, 138)
        Me.documentAttributesList.TabIndex = 7
        Me.documentAttributesList.Title = ""
        Me.documentAttributesList.TitleVisible = True
        '
        'spHor
        '
        Me.spHor.Dock = System.Windows.Forms.DockStyle.Top
        Me.spHor.Location = New System.Drawing.Point(0, 260)
        Me.spHor.MinExtra = 100
        Me.spHor.MinSize = 100
        Me.spHor.Name = "spHor"
        Me.spHor.Size = New System.Drawing.Size(573, 3)
        Me.spHor.TabIndex = 2
        Me.spHor.TabStop = False
        '
        'MatchUI
        '
        Me.Name = "MatchUI"
        Me.CommonPanel.ResumeLayout(False)
        Me.pnObj.ResumeLayout(False)
        Me.pnObjBtns.ResumeLayout(False)
        Me.gbSiblings.ResumeLayout(False)
        Me.pnDoc.ResumeLayout(False)
        Me.documentButtonsPanel.ResumeLayout(False)
        Me.gbDocActions.ResumeLayout(False)

    End Sub

End Class
