' Builds a form with one tab page per TabInfo, each page hosting that node's UI docked to fill it
' and showing a state icon cached per state name. When the selected tab changes, the previous
' node's current object XML id is handed to the newly selected node, and the form's accept button
' follows the selected node. Two checkboxes mirror the "TobisAvailable" and "UpdateObjects"
' properties of a context XML document: they are read when the context is set and written back on
' each change. The statistics button needs SetStatInputDocument and SetProcessingNodeCollection to
' have been called first, since it uses the stored input document and the matching node to build
' statistics, reports and a class list for a modal dialog. Closing asks for confirmation and then
' marks the form as aborted by the user.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports Torvirio.Lanmelix.Base
Imports Torvirio.Lanmelix.Statistics
Public Class MainTabs

    ''' <summary>
    ''' Set to True only by the Closing handler after the user confirms.
    ''' </summary>
    Private m_IsUserAbort As Boolean = False
    ''' <summary>
    ''' Tabs are added in collection order, so collection index i and tab index i refer to the same
    ''' node; the selection handler depends on this.
    ''' </summary>
    Private m_htTabInfos As Collection(Of TabInfo)       'id = nodeid, value = TabInfo (TabPage, ProcessingNodeUI etc.)
    ''' <summary>
    ''' Starts at 0, which is the first tab. The selection handler reads it before updating it, so
    ''' during that handler it still names the previously selected tab.
    ''' </summary>
    Private m_iCurrTabIndex As Integer                   ' Index des aktuell selektierten TabControls
    Private m_imageList As New System.Windows.Forms.ImageList                                'holds state icons of nodes
    ''' <summary>
    ''' Maps each state name to its image index. Only the first icon seen for a name is stored, and
    ''' that index is reused for every later icon with the same name.
    ''' </summary>
    Private m_imageNames As New Hashtable                '...                       and their names
    Private m_xdContext As XmlDocument
    Private m_xdStatInputDoc As XmlDocument
    'matching node
    Private m_pnMatchNode As ProcessingNodeUI

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property IsUserAbort() As Boolean
        Get
            Return m_IsUserAbort
        End Get
        Set(ByVal Value As Boolean)
            m_IsUserAbort = Value
        End Set
    End Property

    Public Sub New(ByVal htTabInfos As Collection(Of TabInfo))
        Me.New()
        Me.CenterToScreen()
        ' The list is assigned before the tabs are built, so the image indexes set on the pages
        ' refer to it.
        tbNodes.ImageList = m_imageList
        m_htTabInfos = htTabInfos
        AddNodeTabs(m_htTabInfos)
    End Sub

    Public Property SelectedTabIndex As Integer
        Get
            Return tbNodes.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            tbNodes.SelectedIndex = value
        End Set
    End Property

    Public Sub SetStatInputDocument(ByVal xdStatInput As XmlDocument)
        m_xdStatInputDoc = xdStatInput
    End Sub

    Public Sub SetProcessingNodeCollection(ByVal list As ArrayList)
        SetMatchingNode(list)
    End Sub

    ''' <summary>
    ''' Compares the runtime type's full name without regard to case, and keeps the first match
    ''' only. If nothing matches, the field keeps its previous value.
    ''' </summary>
    Private Sub SetMatchingNode(ByVal al As ArrayList)
        For Each mnd As Main.MetaNodeDescr In al
            If (StrComp(mnd.ProcNode.GetType().FullName, _
                "Torvirio.Lanmelix.MatchingNode", CompareMethod.Text) = 0) Then
                m_pnMatchNode = mnd.ProcNodeUI
                Exit For
            End If
        Next
    End Sub

    Public Sub SetFileNames(ByVal configFileName As String, ByVal inputFileName As String, _
        ByVal outputFileName As String, ByVal logFileName As String)
        txConfig.Text = configFileName
        txInput.Text = inputFileName
        txOutput.Text = outputFileName
        txLog.Text = logFileName
    End Sub
    Public Sub SetContextXml(ByVal context As XmlDocument)
        m_xdContext = context

        If (Not m_xdContext Is Nothing) Then
            'TOBIS available?
            Dim strTobisAvailable As String = _
                Misc.GetPropertyInContext(m_xdContext, "TobisAvailable")
            ' IsNumeric is checked before the conversion, so text such as "True" is ignored. A
            ' numeric string converts to True when it is nonzero. Example: "1" enables and checks
            ' the box, while "0" leaves it as it was. The box is never unchecked here.
            If ((strTobisAvailable <> "") AndAlso IsNumeric(strTobisAvailable) _
                AndAlso CType(strTobisAvailable, Boolean)) Then
                chkTobis.Enabled = True
                chkTobis.Checked = True
            End If
            'Update objects?
            Dim strUpdateObjects As String = _
                Misc.GetPropertyInContext(m_xdContext, "UpdateObjects")
            ' Example: "0" enables the box and unchecks it. If Checked actually changes, the
            ' CheckedChanged handler writes "1" or "0" back, because the context is already
            ' stored; for instance "2" becomes "1".
            If ((strUpdateObjects <> "") AndAlso IsNumeric(strUpdateObjects)) Then
                chkUpdateObjects.Enabled = True
                chkUpdateObjects.Checked = CType(strUpdateObjects, Boolean)
            End If
        End If
    End Sub

    ''' <summary>
    ''' tabIndex indexes tbNodes.TabPages. A Nothing icon leaves the page's image unchanged, but the
    ''' form is still refreshed.
    ''' </summary>
    Public Sub SetNodeStateIcon(ByVal stateIcon As Icon, ByVal stateId As ProcessingNodeUI.StateId, ByVal tabIndex As Integer)
        Dim iImageIndex As Integer = GetStateImageIndex(stateIcon, stateId.ToString)
        If iImageIndex >= 0 Then
            tbNodes.TabPages(tabIndex).ImageIndex = iImageIndex
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns -1 for a Nothing icon. Otherwise a new name is given the next index; for example,
    ''' with two images cached, a third name gets index 2.
    ''' </summary>
    Private Function GetStateImageIndex(ByVal StateIcon As Icon, ByVal sNodeStateName As String) As Integer
        If (StateIcon Is Nothing) Then Return -1
        If (Not m_imageNames.ContainsKey(sNodeStateName)) Then
            ' The count is read before the add, so it equals the index the new image will receive.
            m_imageNames.Add(sNodeStateName, m_imageList.Images.Count)
            m_imageList.Images.Add(StateIcon)
        End If
        Return CType(m_imageNames.Item(sNodeStateName), Integer)
    End Function

    Private Sub AddNodeTabs(ByVal htTabInfos As Collection(Of TabInfo))
        Dim i As Integer
        For i = 0 To htTabInfos.Count - 1
            Dim tabInfo As TabInfo = htTabInfos(i)
            Dim tabPage As TabPage = New TabPage(tabInfo.TabCaption)
            ' sichtbarmachung
            tabPage.Anchor = ((((AnchorStyles.Top Or AnchorStyles.Bottom) _
                      Or AnchorStyles.Left) _
                      Or AnchorStyles.Right))
            ' Mono sizes a page only when it is shown; a screen docked in a smaller page loses
            ' its anchored layout.
            tabPage.Bounds = tbNodes.DisplayRectangle
            ' The node control goes onto the page here, but its Dock is set to Fill only after the
            ' page has joined tbNodes.
            tabPage.Controls.Add(tabInfo.NodeUI.NodeUI)
            tabPage.ToolTipText = tabInfo.TabDescription
            ' The page remembers which TabInfo id it shows.
            tabPage.Tag = tabInfo.Id
            Dim iImageIndex As Integer = GetStateImageIndex(tabInfo.StateIcon, tabInfo.StateId.ToString)
            If iImageIndex >= 0 Then
                tabPage.ImageIndex = iImageIndex
            End If
            tbNodes.TabPages.Add(tabPage)
            tabInfo.NodeUI.NodeUI.Dock = DockStyle.Fill
        Next
        ' The first tab is the selected one.
        Me.AcceptButton = m_htTabInfos(0).NodeUI.AcceptButton
    End Sub

    Private Sub tbNodes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNodes.SelectedIndexChanged
        If (tbNodes.TabCount = 0) Then
            Exit Sub
        End If
        ' The id is read from the old tab before the index moves. Example: if tab 0 shows object
        ' "x" and tab 2 is selected, tab 2's node receives "x". An empty id is not passed on, but
        ' the accept button still changes.
        Dim sCurrentXmlId As String = m_htTabInfos.Item(m_iCurrTabIndex).NodeUI.CurrentObjectXmlId
        m_iCurrTabIndex = tbNodes.SelectedIndex
        Me.AcceptButton = m_htTabInfos.Item(m_iCurrTabIndex).NodeUI.AcceptButton
        If sCurrentXmlId = "" Then
            Exit Sub
        End If
        m_htTabInfos.Item(tbNodes.SelectedIndex).NodeUI.CurrentObjectXmlId = sCurrentXmlId
    End Sub

    ''' <summary>
    ''' DefaultButton2 makes "No" the default answer. Cancelling leaves the form open and
    ''' IsUserAbort unchanged.
    ''' </summary>
    Private Sub frMainTabs_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If MsgBox("Do you want to close LANMELIX application?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) _
                = MsgBoxResult.No Then
            e.Cancel = True
            Exit Sub
        End If
        m_IsUserAbort = True
    End Sub

    Private Sub chkTobis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTobis.CheckedChanged
        If Not m_xdContext Is Nothing Then
            ' IIf returns Object, hence the CType. Nothing is written when no context has been
            ' set.
            Misc.SetPropertyInContext(m_xdContext, "TobisAvailable", _
                CType(IIf(chkTobis.Checked, "1", "0"), String))
        End If
    End Sub

    Private Sub chkUpdateObjects_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdateObjects.CheckedChanged
        If Not m_xdContext Is Nothing Then
            Misc.SetPropertyInContext(m_xdContext, "UpdateObjects", _
                CType(IIf(chkUpdateObjects.Checked, "1", "0"), String))
        End If
    End Sub

    'Shows Statistics and Reports
    Private Shared Sub ShowStatistics(ByVal xdStats As XmlDocument, ByVal xdRep As XmlDocument, ByVal htAllClassesWithIndexes As Hashtable)
        ' ShowDialog blocks until the dialog closes, so the caller's cursor restore runs only
        ' after that.
        Dim statDlg As New StatisticsDialog()
        statDlg.Init(xdStats, xdRep, htAllClassesWithIndexes)
        statDlg.ShowDialog()
    End Sub

    Private Sub btStatGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btStatGen.Click
        'change the cursors
        Me.Cursor = New System.Windows.Forms.Cursor(Cursors.WaitCursor.Handle)
        'get statistics
        Dim xdStats As XmlDocument = CType(StatisticsMaker.GenerateStatistics(m_xdStatInputDoc), XmlDocument)
        'get reports
        Dim xdRep As XmlDocument
        ' Reports are built only when the matching node has moved beyond NotInit and InputValid.
        ' Otherwise Nothing is passed to the dialog in place of reports.
        If (m_pnMatchNode.ProcState = ProcessingNodeUI.StateId.InputValid) Or _
           (m_pnMatchNode.ProcState = ProcessingNodeUI.StateId.NotInit) Then
            xdRep = Nothing
        Else
            xdRep = CType(ReportsMaker.GenerateReports(m_pnMatchNode.OutputXml(), _
                CType(m_pnMatchNode.ProcNode, MatchingNode).OutputClassInfos()), XmlDocument)
        End If

        'show statistics
        ShowStatistics(xdStats, xdRep, GetAllClasses())
        ' restores the cursors
        Me.Cursor = New System.Windows.Forms.Cursor(Cursors.Default.Handle)
    End Sub

    ''' <summary>
    ''' Skips empty names and "ROOT" in any letter case. Example: "A", "", "Root", "B" gives {"1":
    ''' "A", "2": "B"}. Duplicate names are kept, because keys come from the running count.
    ''' </summary>
    Private Function GetAllClasses() As Hashtable
        Dim allClasses As New Hashtable()
        Dim dbcci As DBConvertedClassInfo
        For Each dbcci In CType(m_pnMatchNode.ProcNode, MatchingNode).DBConvertedInfo.DBClassInfo
            If (dbcci.OutputClassName <> "") AndAlso _
               (UCase(dbcci.OutputClassName) <> "ROOT") Then
                ' Keys are the strings "1" to Count over the classes kept, the way
                ' StatisticsDialog reads them.
                allClasses.Add(CStr(allClasses.Count + 1), dbcci.OutputClassName)
            End If
        Next
        Return allClasses
    End Function
End Class
