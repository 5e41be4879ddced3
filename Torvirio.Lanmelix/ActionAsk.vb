' Shows a modal prompt that asks the user which action to take for an event, and reports the
' choice through ReturnAction and Apply4All. Callers construct the form, call Init with the event
' ID and its context, show it, and then read the two properties. Init fills the header, the
' optional message and the object's ID fields, shrinks the layout around whichever parts are
' empty, and loads the action list. The OK handler maps the chosen combo entry back to its action
' key.
Option Explicit On
Imports Torvirio.Lanmelix.Base
Partial Public Class ActionAsk
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' Written only by the OK handler, so after Cancel it keeps whatever value it had before.
    ''' </summary>
    Private m_returnAction As ActionDispatcher.Action
    Private m_fApply4All As Boolean
    Private m_hsIDFields As Hashtable

    ''' <summary>
    ''' Maps each action key to its display text. The combo follows this table's enumeration order,
    ''' which for a Hashtable is not insertion order.
    ''' </summary>
    Private m_htActionsDescription As Hashtable

    Public Property [Apply4All]() As Boolean
        Get
            Return m_fApply4All
        End Get
        Set(ByVal Value As Boolean)
            m_fApply4All = Value
        End Set
    End Property

    Public Property [ReturnAction]() As ActionDispatcher.Action
        Get
            Return m_returnAction
        End Get
        Set(ByVal Value As ActionDispatcher.Action)
            m_returnAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Must run before the form is shown. context.Context must not be Nothing, because its Count is
    ''' read below.
    ''' </summary>
    Public Sub Init(ByVal eventId As String, ByVal context As Base.IEventContext)
        Dim sHeader As String
        Dim fMsgVis As Boolean, fAttrsVis As Boolean

        m_hsIDFields = context.Context
        ' With no descriptions supplied, the five listed actions are offered under their default
        ' names.
        If context.ActionsDescription Is Nothing Then
            m_htActionsDescription = New Hashtable
            m_htActionsDescription.Add(ActionDispatcher.Action.Abort, ActionDispatcher.Act2String(ActionDispatcher.Action.Abort))
            m_htActionsDescription.Add(ActionDispatcher.Action.FixTobis, ActionDispatcher.Act2String(ActionDispatcher.Action.FixTobis))
            m_htActionsDescription.Add(ActionDispatcher.Action.FixXml, ActionDispatcher.Act2String(ActionDispatcher.Action.FixXml))
            m_htActionsDescription.Add(ActionDispatcher.Action.Skip, ActionDispatcher.Act2String(ActionDispatcher.Action.Skip))
            m_htActionsDescription.Add(ActionDispatcher.Action.FixDB, ActionDispatcher.Act2String(ActionDispatcher.Action.FixDB))
        Else
            m_htActionsDescription = context.ActionsDescription()
        End If

        ' VB string comparison treats Nothing as "", so a missing header also falls back to the
        ' event name.
        If context.Header = "" Then
            sHeader = EventDesc(eventId)
        Else
            sHeader = context.Header()
        End If

        ' Appends to the designer's label text, so a label reading X becomes X 'No Key'. A second
        ' Init call would append again.
        lbMain.Text &= " '" & sHeader & "'"

        fMsgVis = (context.Message <> "")
        fAttrsVis = (m_hsIDFields.Count <> 0)

        SetFormComponents(fMsgVis, fAttrsVis)

        If (fMsgVis) Then
            Message.Text = context.Message
        End If

        If fAttrsVis Then
            ' The object class is shown in the label and removed so it is not listed as a field.
            ' Count was taken before the removal, so a table holding only ObjCls still shows an
            ' empty list.
            lbObject.Text += m_hsIDFields.Item("ObjCls")
            m_hsIDFields.Remove("ObjCls")
            Add2Lv()
        End If

        FillcbActions()

    End Sub

    Private Sub FillcbActions()
        Dim di As DictionaryEntry
        Dim index As Integer

        ' Tag keeps combo index to action key, because display order cannot be recovered from the
        ' Hashtable later.
        cbActions.Tag = New Hashtable
        cbActions.BeginUpdate()
        For Each di In m_htActionsDescription
            index = cbActions.Items.Add(di.Value)
            cbActions.Tag.Add(index, di.Key)
        Next
        ' Throws if the action table is empty.
        cbActions.SelectedItem = cbActions.Items(0)
        cbActions.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sums the heights of hidden parts and moves everything below them up by that amount. For
    ''' example, a hidden 40-pixel message moves the checkbox and buttons up 40 and shrinks the form
    ''' by 40.
    ''' </summary>
    Private Sub SetFormComponents(ByVal fMsgVis As Boolean, ByVal fAttrsVis As Boolean)
        Dim incrHeight As Integer

        incrHeight = 0
        ' Creating the form raises Load, which applies the form's scaling, so the heights read
        ' below are final before they are subtracted.
        Me.CreateControl()

        Message.Visible = fMsgVis
        lvObjFlds.Visible = fAttrsVis
        lbObject.Visible = fAttrsVis

        If (fMsgVis = False) Then
            incrHeight += Message.Height
        End If

        If (fAttrsVis = False) Then
            ' Includes the gap from the label's top to the list's top, so the hidden label's row
            ' is reclaimed too.
            incrHeight += lvObjFlds.Height + (lvObjFlds.Top - lbObject.Top)
        End If

        ' Here incrHeight holds only the message's height, so the visible field block slides up
        ' into the message's space.
        If fAttrsVis Then
            lbObject.Top -= incrHeight
            lvObjFlds.Top -= incrHeight
        End If
        cbAll.Top -= incrHeight
        btnOK.Top -= incrHeight
        btnCancel.Top -= incrHeight

        Me.Height -= incrHeight
    End Sub

    Private Shared Function EventDesc(ByVal sEventID As String) As String
        Select Case sEventID
            Case "evKeyNonUnique" : Return "Key Non Unique"
            Case "evNoKey" : Return "No Key"
            Case "evErrGuid" : Return "Error Guid"
            Case "evErrIdBlock" : Return "Error ID Block"
            Case "evGuidNonUnique" : Return "Guid Non Unique"
            Case "evErrKey" : Return "Error key"
            Case "evBadParent" : Return "Bad parent"
            Case "evDuplGUIDInDB" : Return "Duplicated GUID in DB"
            Case "evDuplKeysInDB" : Return "Duplicated key in DB"
            Case "evErrRegisterObjectAliasToGUID" : Return "Cannot register object"
            Case "evObjAlreadyMatched" : Return "Object from HyperDoc has been already matched"

            ' Unknown IDs are shown unchanged.
            Case Else : Return sEventID
        End Select
    End Function

    Private Sub Add2Lv()
        Dim fld As DictionaryEntry

        Dim lvItem As ListViewItem

        Dim sTokens(1) As String

        Dim itItems As IDictionaryEnumerator

        itItems = m_hsIDFields.GetEnumerator

        While itItems.MoveNext
            fld = CType(itItems.Current, DictionaryEntry)
            sTokens(0) = CStr(fld.Key)
            sTokens(1) = CStr(fld.Value)
            ' Each remaining entry becomes a row with the key in the first column and the value in
            ' the second.
            lvItem = New ListViewItem(sTokens)
            lvObjFlds.Items.Add(lvItem)
        End While
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Looks up the action key stored by FillcbActions for the selected index.
        Me.ReturnAction = CInt(cbActions.Tag(cbActions.SelectedIndex))
        ' Apply4All changes only on OK; Cancel leaves it as it was.
        m_fApply4All = cbAll.Checked
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
