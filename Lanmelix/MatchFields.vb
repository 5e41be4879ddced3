Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic

Public Class MatchFields

    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>List of Matching Fields for primary class</summary>
    Private m_htMatchFields As New Hashtable

    ''' <summary>List of attributes for classes</summary>
    Private m_htAttribs As Hashtable

    Private m_fUseIDBlock As Boolean

    Private m_htIDBlocks As New Hashtable

#End Region

#Region "Properties"


    Public ReadOnly Property Fields() As Hashtable
        Get
            Return m_htMatchFields
        End Get
    End Property

#End Region


    Public Sub Init(ByVal matchFields As Hashtable, _
                    ByVal classes As ArrayList, _
                    ByVal attributes As Hashtable, _
                    ByVal useIdBlock As Boolean)

        If useIdBlock Then

            ' Idblock is used. We should check IDBlock fields
            m_htMatchFields = CType(matchFields.Clone, Hashtable)
            ' A second copy is kept so that checking the box again can restore the original ID
            ' block fields after edits. Hashtable.Clone is shallow, but UpdateMatchFieldsHT stores
            ' a new ArrayList and never mutates the old one, so this snapshot keeps its lists
            ' intact.
            m_htIDBlocks = CType(matchFields.Clone, Hashtable)
            m_fUseIDBlock = True
            ' Enable chkUseIDblock. It always initialised as checked
            chkUseIDBlock.Enabled = True
            ' The designer already starts the box checked, so this raises no CheckStateChanged and
            ' EnableControls is not run. That is why the list views are disabled by hand here.
            chkUseIDBlock.Checked = True
            ' Disable all controls except chkUseIDBlock
            lvAllFields.Enabled = False
            lvMatchFields.Enabled = False
            btnAddAll.Enabled = False
            btnAddOne.Enabled = False
            btnRemoveAll.Enabled = False
            btnRemoveOne.Enabled = False

        Else
            If matchFields Is Nothing Then
                m_htMatchFields = New Hashtable
            Else
                ' The caller's hashtable is cloned, so edits reach the caller only through Fields.
                m_htMatchFields = CType(matchFields.Clone, Hashtable)
            End If
            m_fUseIDBlock = False
            chkUseIDBlock.Enabled = False
            ' Moving from the designer's checked state to unchecked raises CheckStateChanged,
            ' which calls EnableControls(True).
            chkUseIDBlock.Checked = False
        End If

        m_htAttribs = attributes
        Dim name As String

        For Each name In classes
            cbClass.Items.Add(name)
        Next
        ' Setting Sorted after the items are added sorts the ones already in the list.
        cbClass.Sorted = True

    End Sub

    ''' <summary>
    ''' Fill Attributes List View with all fields of current class
    ''' </summary>
    Private Sub FillAllFieldsLV(ByVal sClass As String)
        Dim li As ListViewItem
        Dim sField As String
        ' Every class added to cbClass needs an entry in attributes. A missing key yields Nothing,
        ' and For Each over Nothing throws.
        For Each sField In CType(m_htAttribs.Item(sClass), IEnumerable)
            li = New ListViewItem(sField)
            lvAllFields.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Fill Match Fields List View with fields for matching
    ''' </summary>
    Private Sub FillMatchFieldsLV(ByVal sClass As String)
        Dim li As ListViewItem
        Dim sField As String

        ' A class with no entry shows an empty matching list.
        If m_htMatchFields.Contains(sClass) Then
            For Each sField In CType(m_htMatchFields.Item(sClass), IEnumerable)
                li = New ListViewItem(sField)
                lvMatchFields.Items.Add(li)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Is attribute name already in list - listView selected items
    ''' </summary>
    Private Shared Function IsInListViewItems(ByVal lv As ListView, _
                                              ByVal attribute As String) As Boolean
        For Each itm As ListViewItem In lv.Items
            If itm.Text = attribute Then
                ' If no item matches, the function returns False, the default value of a Boolean
                ' result.
                IsInListViewItems = True
                Exit Function
            End If
        Next
    End Function

    '''<summary>
    ''' Update hashtable of match attributes
    ''' </summary>
    Private Sub UpdateMatchFieldsHT()
        Dim itm As ListViewItem
        Dim arrMatch As New ArrayList
        ' The old entry is removed first because Hashtable.Add throws on a duplicate key.
        If m_htMatchFields.ContainsKey(cbClass.Text) Then
            m_htMatchFields.Remove(cbClass.Text)
        End If
        For Each itm In lvMatchFields.Items
            arrMatch.Add(itm.Text)
        Next
        ' An empty list is still stored, so a class whose fields were all removed keeps an entry
        ' with no fields.
        m_htMatchFields.Add(cbClass.Text, arrMatch)
    End Sub

    ''' <summary>
    ''' ReLoad list of ID Blocks
    ''' </summary>
    Private Sub ReloadIDBlocks()
        ' This discards edits for every class, not only the one shown.
        m_htMatchFields = CType(m_htIDBlocks.Clone, Hashtable)
        lvMatchFields.Items.Clear()
        FillMatchFieldsLV(cbClass.Text)
    End Sub

    ''' <summary>
    ''' Enable / disable controls
    ''' </summary>
    Private Sub EnableControls(ByVal fEnable As Boolean)
        lvAllFields.Enabled = fEnable
        lvMatchFields.Enabled = fEnable
        btnAddAll.Enabled = fEnable
        btnAddOne.Enabled = fEnable
        btnRemoveAll.Enabled = fEnable
        btnRemoveOne.Enabled = fEnable
        If fEnable Then
            lvAllFields.BackColor = Color.FromKnownColor(KnownColor.Window)
            lvMatchFields.BackColor = Color.FromKnownColor(KnownColor.Window)
        Else
            lvAllFields.BackColor = Color.FromKnownColor(KnownColor.Control)
            lvMatchFields.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
    End Sub

#Region "Event Handlers"

    ''' <summary>
    ''' Update MatchFields hashtable and then close window
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Update MatchFields hashtable
        Call UpdateMatchFieldsHT()
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Close form without updating hashtable MatchFields
    ''' </summary>

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Refill list views when class is selected
    ''' </summary>
    Private Sub cbClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbClass.SelectedIndexChanged
        lvAllFields.Items.Clear()
        lvMatchFields.Items.Clear()
        Call FillAllFieldsLV(cbClass.Text)
        Call FillMatchFieldsLV(cbClass.Text)
    End Sub

    ''' <summary>
    ''' Add selected attribute from lvAllFields to lvMatchFields
    ''' </summary>
    Private Sub btnAddOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOne.Click
        Dim sName As String
        Dim li As ListViewItem
        ' MultiSelect is off, so at most one item can be selected. With nothing selected, the
        ' table is still rewritten from the unchanged list.
        If Not lvAllFields.SelectedItems Is Nothing AndAlso lvAllFields.SelectedItems.Count = 1 Then
            sName = lvAllFields.SelectedItems(0).Text
            If Not MatchFields.IsInListViewItems(lvMatchFields, sName) Then
                li = New ListViewItem(sName)
                lvMatchFields.Items.Add(li)
            End If
        End If
        ' Update hashtable MatchFields
        UpdateMatchFieldsHT()
    End Sub

    ''' <summary>
    ''' Remove selected attribute from lvMatchFields
    ''' </summary>

    Private Sub btnRemoveOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveOne.Click

        If Not lvMatchFields.SelectedItems Is Nothing AndAlso lvMatchFields.SelectedItems.Count = 1 Then

            lvMatchFields.Items.Remove(lvMatchFields.SelectedItems(0))

        End If
        ' Update hashtable MatchFields
        UpdateMatchFieldsHT()

    End Sub

    ''' <summary>
    ''' Add all attributes from lvAllFields to lvMatchFields
    ''' </summary>

    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        ' Clearing first replaces the list rather than merging into it, so no field is added
        ' twice.
        lvMatchFields.Items.Clear()
        Dim li As ListViewItem
        For Each li In lvAllFields.Items
            lvMatchFields.Items.Add(li.Text)
        Next
        ' Update hashtabel MatchFields
        UpdateMatchFieldsHT()

    End Sub

    ''' <summary>
    ''' Remove all attributes from lvMatchFields
    ''' </summary>

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        lvMatchFields.Items.Clear()
        UpdateMatchFieldsHT()
    End Sub

    ''' <summary>
    ''' If checkbox is checked - enable and check IDBlock Fields for matching
    ''' </summary>

    Private Sub chkUseIDBlock_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseIDBlock.CheckStateChanged
        If chkUseIDBlock.CheckState = CheckState.Checked Then
            ' Only a dialog opened with ID blocks has a snapshot worth restoring.
            If m_fUseIDBlock Then
                Call ReloadIDBlocks()
            End If
            Call EnableControls(False)
        ElseIf chkUseIDBlock.CheckState = CheckState.Unchecked Then
            EnableControls(True)
        End If
    End Sub


#End Region

End Class
