' Provides a base user control that shows a processing node's XML result as an object tree, a
' document list and a log, and lets the user approve, rerun or reset edits. Init must run first to
' attach the node UI and create the change tables; SetUIParameters then reads the config section,
' and ShowXml loads the output. The approved result is kept in the main element while the display
' works on a separate copy, which the tree shows in Out and Both modes. ApproveChanges and the
' Reset button reconcile the two, either promoting the copy after logging changed objects and
' documents as warnings, or discarding it. Setting ProcessingState updates the status bar and
' enables or disables the buttons, and the protected events and change-table methods are reachable
' only from derived controls.
Imports System.Xml
Imports System.Globalization

Public Class CommonUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised around the button actions and selections below; ChangesNotApproved fires both when
    ''' the user answers No to approval and after a confirmed reset, and it passes Nothing as its
    ''' event args.
    ''' </summary>
    Protected Event ChangesApproved As EventHandler(Of EventArgs)
    Protected Event ChangesNotApproved As EventHandler(Of EventArgs)
    Protected Event ApproveClicked As EventHandler(Of EventArgs)
    Protected Event ProcessClicked As EventHandler(Of EventArgs)
    Protected Event ProcessFinished As EventHandler(Of EventArgs)
    Protected Event ResetClicked As EventHandler(Of EventArgs)
    Protected Event ResetFinished As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Carries the tree's own TreeViewEventArgs, while the other forwarded events pass the clicked
    ''' control's EventArgs.
    ''' </summary>
    Protected Event ObjectSelected As EventHandler(Of TreeViewEventArgs)
    Protected Event DocSelected As EventHandler(Of EventArgs)
    Protected Event DocDoubleClick As EventHandler(Of EventArgs)
    Protected Event MainSplitterMoved As EventHandler(Of EventArgs)
    Protected Event CommonPanelResize As EventHandler(Of EventArgs)

    'State of UI node
    Private m_CurrentStateID As Base.ProcessingNodeUI.StateId
    'Message title
    Protected Const MessageCaption As String = "TDXMPP UI"
    'Xml element with UI parameters
    Private m_xeUIParamsXmlElement As XmlElement
    'Xml element for navigation tree
    Private m_xeMain As XmlElement
    'Xml element copy for navigation tree
    Private m_xeMainCopy As XmlElement
    'Processing Node UI
    Private m_ProcNodeUI As Base.ProcessingNodeUI
    'Input xml element or merged working tree (depending on parameter from config file)
    Private m_xeInputXML As XmlElement
    'From Completer node: merged working tree from Tree Copier and input from Matcher
    Private m_xeMergedTree As XmlElement
    'XMLID attribute name
    Private m_sXMLIDName As String
    'True if tree has been modified
    Private m_fIsDirty As Boolean
    'Collection with the changed objects which not yet logged
    Private m_htChangedObjs As Hashtable
    'Collection with the changed documents which not yet logged
    Private m_htChangedDocs As Hashtable
    'Show xml parameter
    Protected Property ShownXml() As String
        Get
            Return m_ShownXML
        End Get
        Set(ByVal Value As String)
            m_ShownXML = Value
        End Set
    End Property
    'Show xml parameter
    Private m_ShownXML As String = "Out"

    ''' <summary>
    ''' Keyed by XML id, each id holding the latest element given to AddChangedDocument2Log; a reset
    ''' replaces the table with a new one, so reread this property instead of keeping the reference.
    ''' </summary>
    Protected ReadOnly Property ChangedDocuments() As Hashtable
        Get
            Return m_htChangedDocs
        End Get
    End Property
    ''' <summary>
    ''' Same shape as ChangedDocuments, for objects; also replaced on reset and cleared on a Yes or
    ''' No approval answer.
    ''' </summary>
    Protected ReadOnly Property ChangedObjects() As Hashtable
        Get
            Return m_htChangedObjs
        End Get
    End Property

    'Gets or sets the new value for fIsDirty 
    Public Overridable Property IsDirty() As Boolean
        Get
            ' Within this class only a document change sets this True; Init, a Yes or No in
            ' ApproveChanges and a confirmed reset clear it. While True, ProcessedXml and the
            ' Approve button ask for approval first.
            Return m_fIsDirty
        End Get
        Set(ByVal Value As Boolean)
            m_fIsDirty = Value
        End Set
    End Property
    Protected Property XmlIdName() As String
        Get
            Return m_sXMLIDName
        End Get
        Set(ByVal Value As String)
            m_sXMLIDName = Value
        End Set
    End Property
    ''' <summary>
    ''' Refilled by TreeInput each time the tree is loaded in Both mode; in other modes it keeps
    ''' whatever was last stored.
    ''' </summary>
    Protected Property MergedTreeXml() As XmlElement
        Get
            Return m_xeMergedTree
        End Get
        Set(ByVal Value As XmlElement)
            m_xeMergedTree = Value
        End Set
    End Property
    Protected Property InputXml() As XmlElement
        Get
            Return m_xeInputXML
        End Get
        Set(ByVal Value As XmlElement)
            m_xeInputXML = Value
        End Set
    End Property
    Protected Property NodeUI() As Base.ProcessingNodeUI
        Get
            Return m_ProcNodeUI
        End Get
        Set(ByVal Value As Base.ProcessingNodeUI)
            m_ProcNodeUI = Value
        End Set
    End Property
    ''' <summary>
    ''' The working copy; a Yes in ApproveChanges copies it over MainXmlElement, while No or a reset
    ''' copies MainXmlElement back over it.
    ''' </summary>
    Protected Property MainXmlElementCopy() As XmlElement
        Get
            Return m_xeMainCopy
        End Get
        Set(ByVal Value As XmlElement)
            m_xeMainCopy = Value
        End Set
    End Property
    ''' <summary>
    ''' The approved result returned by ProcessedXml; besides this setter, only InitXml and a Yes in
    ''' ApproveChanges replace it.
    ''' </summary>
    Protected Property MainXmlElement() As XmlElement
        Get
            Return m_xeMain
        End Get
        Set(ByVal Value As XmlElement)
            m_xeMain = Value
        End Set
    End Property
    Protected Property UIParametersXml() As XmlElement
        Get
            Return m_xeUIParamsXmlElement
        End Get
        Set(ByVal Value As XmlElement)
            m_xeUIParamsXmlElement = Value
        End Set
    End Property

    ''' <summary>
    ''' The member names become log message ids through ToString in LogChangedObjects and
    ''' LogChangedDocuments.
    ''' </summary>
    Protected Enum MessageId
        ObjectAttributesChangedManually
        DocumentAttributesChangedManually
    End Enum

    'Initialization
    Public Sub Init(ByVal nodeUI As Base.ProcessingNodeUI)
        ' Must run before anything that touches the node UI or the change tables; calling it again
        ' drops pending changes by creating fresh tables and clearing the dirty flag.
        m_ProcNodeUI = nodeUI
        m_fIsDirty = False
        m_htChangedObjs = New Hashtable
        m_htChangedDocs = New Hashtable
    End Sub

    'Current UI processing state
    Public Property ProcessingState() As Base.ProcessingNodeUI.StateId
        Get
            Return m_CurrentStateID
        End Get
        Set(ByVal Value As Base.ProcessingNodeUI.StateId)
            ' Goes through SetCurrentState so the status bar and buttons follow the state; an
            ' unknown value throws after the field has already been assigned.
            SetCurrentState(Value)
        End Set
    End Property
    Public ReadOnly Property ProcessedXml() As XmlElement
        Get
            ' Reading the result while dirty asks the user first; on Cancel the flag stays set and
            ' the last approved element is returned without the pending edits.
            If (m_fIsDirty) Then
                ApproveChanges()
            End If
            Return m_xeMain
        End Get
    End Property
    Public Property CurrentObjectByXmlId() As String
        Get
            Return tvHier.CurrentObjectByXmlId
        End Get
        Set(ByVal Value As String)
            ' Kept in m_XmlId, like each object selected in the tree, so ShowXml can reselect it
            ' after a reload. The getter reads the tree's live selection instead.
            m_XmlId = Value
            tvHier.CurrentObjectByXmlId = m_XmlId
        End Set
    End Property
    Dim m_XmlId As String
    Public ReadOnly Property NodeStateIcon() As System.Drawing.Icon
        Get
            ' Panel 1 holds the state text and icon written by SetCurrentState; it is Nothing when
            ' no icon is configured for the current state.
            Return StBar.Panels(1).Icon
        End Get
    End Property
    Public ReadOnly Property AcceptButton() As System.Windows.Forms.IButtonControl
        Get
            ' Exposes Approve as an IButtonControl so a hosting form can use it as its accept
            ' button.
            Return Me.btApprove
        End Get
    End Property
    Public ReadOnly Property IdCollectionFromLog() As Hashtable
        Get
            Dim RetVal As New Hashtable
            ' Collects each distinct XML id value named in Warning or Error entries of the
            ' logger's current section, with key and value the same string; a Warning and an Error
            ' on id 17 give a single entry 17.
            Dim CurrentSection As XmlElement = Me.m_ProcNodeUI.ProcNode.Logger.CurrentSection
            With CurrentSection
                Dim cerror As XmlElement
                ' The union operator lets one query cover both message kinds, matching only Attrib
                ' children of Object whose Name equals the current XML id name.
                For Each cerror In CurrentSection.SelectNodes(".//Warning/Object/Attrib[@Name='" & Me.m_sXMLIDName & "'] | " & _
                 ".//Error/Object/Attrib[@Name='" & Me.m_sXMLIDName & "']")
                    If Not RetVal.Contains(cerror.GetAttribute("Value")) Then
                        RetVal.Add(cerror.GetAttribute("Value"), cerror.GetAttribute("Value"))
                    End If
                Next
            End With
            Return RetVal
        End Get
    End Property


    'Set UI parameters defined in config file
    Public Overridable Sub SetUIParameters(ByVal xmlParameters As XmlElement)
        'Read some parameters and set corresponding properties
        m_sXMLIDName = m_ProcNodeUI.ProcNode.XmlIdName
        ' The id name is taken from the node before the null check, so it is set even when the
        ' config section is missing; Init must already have set the node UI.
        If (xmlParameters Is Nothing) Then
            MessageBox.Show("UIConfig section empty", MessageCaption, _
             MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            m_xeUIParamsXmlElement = xmlParameters
            ' Expects ExtraUIParams to hold a ShownXML Param; its value (Inp, Out or Both) picks
            ' the tree and document sources in TreeInput and DocInput.
            ShownXml = xmlParameters.SelectSingleNode("ExtraUIParams/Param[@Name='ShownXML']/@Value").InnerText
            StBar.Panels.Item(0).Text = xmlParameters.GetAttribute("Caption")
            Dim sAttribute As String = xmlParameters.GetAttribute("ShowClassName")
            ' An empty or absent ShowClassName leaves the tree's current setting; any other text
            ' goes through CBool.
            If sAttribute.Length > 0 Then
                tvHier.ShowClassName = CBool(sAttribute)
            End If
            tvHier.SetFilters(CType(xmlParameters.SelectSingleNode("Filters"), XmlElement))
        End If
    End Sub

    'Set controls state
    Public Overridable Sub SetControlState(ByVal controlsEnabled As Boolean, ByVal approveButtonEnabled As Boolean, _
     ByVal processButtonEnabled As Boolean, ByVal resetButtonEnabled As Boolean)
        ' The tree, log and status bar share one flag while each button has its own, matching the
        ' per-state table in SetCurrentState.
        tvHier.Enabled = controlsEnabled
        rtLog.Enabled = controlsEnabled
        StBar.Enabled = controlsEnabled
        btApprove.Enabled = approveButtonEnabled
        btProcess.Enabled = processButtonEnabled
        btReset.Enabled = resetButtonEnabled
    End Sub

    'Displays final results
    Public Overridable Sub ShowXml(ByVal xmlInput As XmlElement, ByVal xmlOutput As XmlElement)
        ' Order matters: InitXml must fill the main element and working copy before TreeInput and
        ' DocInput read them, and the log ids are handed to the tree before it is rebuilt.
        m_xeInputXML = xmlInput
        'First of all call Initialization method and fill m_xeMain by real value
        InitXml(xmlOutput)
        Dim info As Base.ClassInfoCollection = Nothing
        ' Input class infos are passed only in Both mode, where the tree mixes output and input
        ' objects; otherwise Nothing is passed.
        If ShownXml = "Both" Then
            info = m_ProcNodeUI.ProcNode.InputClassInfos
        End If
        tvHier.SetIdCollectionFromLog(Me.IdCollectionFromLog)
        ' The rebuilt tree selects its first node, so the object to restore is read before.
        Dim sSelectedXmlId As String = m_XmlId
        tvHier.ShowXml(TreeInput, m_ProcNodeUI.ProcNode.XmlIdName, _
               m_ProcNodeUI.ProcNode.OutputClassInfos, info)
        lvDocs.ShowXml(DocInput)
        ' Going through the property setter stores the id back in m_XmlId as well as selecting it.
        CurrentObjectByXmlId = sSelectedXmlId
        ' The log is reloaded last so it marks the object now selected in the tree.
        ReloadLog(m_ProcNodeUI.ProcNode.Logger.CurrentSection)
    End Sub
    Public Sub ReloadLog(ByVal xmlLogCurrentSection As XmlElement)
        ' Rebinds the log view to the given section with the current id name, refreshes it, then
        ' marks the tree's current selection.
        rtLog.Init(xmlLogCurrentSection, m_sXMLIDName)
        rtLog.RefreshLog()
        rtLog.SetCurrentObject(CurrentObjectByXmlId)
    End Sub

    'Get element by ID
    Public Function GetXmlElementByXmlId(ByVal xml As XmlElement, ByVal xmlId As String) As XmlElement
        ' Defaults to a document-wide search.
        Return GetXmlElementByXmlId(xml, xmlId, True)
    End Function
    Public Function GetXmlElementByXmlId(ByVal xml As XmlElement, ByVal xmlId As String, ByVal globalSearch As Boolean) As XmlElement
        If xml Is Nothing Then
            Return Nothing
        End If
        ' With id name ID, value 5 and globalSearch this becomes //HObject[ObjectAttr[@Name='ID'
        ' and @Value='5']], searching the whole document; without globalSearch only direct HObject
        ' children of xml match. The first match is returned, or Nothing.
        Dim sSelect As String = "HObject[ObjectAttr[@Name='" & m_sXMLIDName & "' and @Value='" & xmlId & "']]"
        If globalSearch Then
            sSelect = "//" & sSelect
        End If
        Return CType(xml.SelectSingleNode(sSelect), XmlElement)
    End Function
    'Gets value of the XmlIdName attribute
    Public Function GetXmlIdValue(ByVal xml As XmlElement) As String
        ' Delegates to the processing node, which owns the id lookup.
        Return m_ProcNodeUI.ProcNode.GetXmlIdValue(xml)
    End Function
    'Selects input data (tree) depending on 'ShownXml' parameter from config file
    Private Function TreeInput() As XmlElement
        Dim xeInputTree As XmlElement = Nothing
        ' Inp shows the raw input, Out the working copy, and Both a merge of the working copy with
        ' the input keyed by the XML id name; any other value shows a message and returns Nothing.
        Select Case (m_ShownXML)
            Case "Inp"
                xeInputTree = m_xeInputXML
            Case "Out"
                xeInputTree = m_xeMainCopy
            Case "Both"
                ' A fresh merge is built on every call, so edits made to the working copy since
                ' the last load appear in it.
                Dim xmldMerged As XmlDocument = Base.Misc.MergeTrees(m_xeMainCopy, m_xeInputXML, m_sXMLIDName)
                m_xeMergedTree = xmldMerged.DocumentElement
                xeInputTree = m_xeMergedTree
            Case Else
                Dim ci As CultureInfo = CultureInfo.CurrentCulture
                Dim msgStr As String = String.Format(ci, "Wrong 'ShownXML' parameter value in config file for {0} node.{1}Correct it and run LANMELIX again.", _
                 m_ProcNodeUI.ProcNode.NodeName, vbCrLf)
                MessageBox.Show(msgStr, MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
        Return xeInputTree
    End Function

    Private Function DocInput() As XmlElement
        Dim xeInputDocs As XmlElement = Nothing
        ' Documents come from the input in both Inp and Both modes and from the working copy only
        ' in Out; an unknown mode returns Nothing silently, since TreeInput reports it when the
        ' tree loads.
        Select Case (m_ShownXML)
            Case "Inp", "Both"
                xeInputDocs = m_xeInputXML
            Case "Out"
                xeInputDocs = m_xeMainCopy
        End Select
        Return xeInputDocs
    End Function

    Private Sub SetCurrentState(ByVal StID As Base.ProcessingNodeUI.StateId)
        'Set current state and execute some initial operations
        m_CurrentStateID = StID
        ' The previous icon is kept so it can be disposed once replaced, because each state loads
        ' a new Icon from disk.
        Dim oldIcon As System.Drawing.Icon = StBar.Panels(1).Icon
        ' NotInit, Process and Invalid disable everything; InputValid enables only Process; Ready
        ' and Approved enable everything.
        Select Case m_CurrentStateID
            Case Base.ProcessingNodeUI.StateId.NotInit
                StBar.Panels(1).Text = "Not initialized"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.NotInit)
                SetControlState(False, False, False, False)
            Case Base.ProcessingNodeUI.StateId.InputValid
                StBar.Panels(1).Text = "Input data available"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.InputValid)
                SetControlState(False, False, True, False)
            Case Base.ProcessingNodeUI.StateId.Process
                StBar.Panels(1).Text = "Processing data"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.Process)
                SetControlState(False, False, False, False)
            Case Base.ProcessingNodeUI.StateId.Ready
                StBar.Panels(1).Text = "Data ready"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.Ready)
                SetControlState(True, True, True, True)
            Case Base.ProcessingNodeUI.StateId.Approved
                StBar.Panels(1).Text = "Data approved"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.Approved)
                SetControlState(True, True, True, True)
            Case Base.ProcessingNodeUI.StateId.Invalid
                StBar.Panels(1).Text = "Data invalidated"
                StBar.Panels(1).Icon = GetStateIcon(Base.ProcessingNodeUI.StateId.Invalid)
                SetControlState(False, False, False, False)
            Case Else
                'Invalid state
                Throw New LanmelixException("Invalid state.")
        End Select
        ' Disposes only when the panel now holds a different object, and skips Nothing.
        If Not oldIcon Is Nothing AndAlso Not oldIcon Is StBar.Panels(1).Icon Then oldIcon.Dispose()
    End Sub

    'Gets icon for specified state from 'UIConfig' section
    Private Function GetStateIcon(ByVal sStateName As Base.ProcessingNodeUI.StateId) As System.Drawing.Icon
        ' Looks up States/State by the state's enum name, e.g. Ready gives State[@name='Ready'];
        ' without a UI section or States node, or with an empty icon value, Nothing is returned.
        If Not m_xeUIParamsXmlElement Is Nothing AndAlso Not m_xeUIParamsXmlElement.SelectSingleNode("States") Is Nothing Then
            Dim sIconRelativePath As String = m_xeUIParamsXmlElement.SelectSingleNode( _
                "States/State[@name='" & sStateName.ToString & "']/@icon").InnerText
            If sIconRelativePath.Length > 0 Then
                ' The path is resolved against the folder of this assembly; a rooted path in the
                ' config wins, since Path.Combine returns the second argument when it is rooted.
                sIconRelativePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(CommonUI).Assembly.Location), sIconRelativePath)
                ' A new Icon on each call; SetCurrentState disposes the one it replaces.
                Return New System.Drawing.Icon(sIconRelativePath)
            End If
        End If
        Return Nothing
    End Function

    'Initialization
    Public Overridable Sub InitXml(ByVal xml As XmlElement)
        ' On Nothing the earlier main element and working copy stay as they were after the
        ' warning.
        If xml Is Nothing Then
            MessageBox.Show("Input XML element is nothing", MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        m_xeMain = xml
        ' The working copy comes from Base.Misc.CopyXml; Out mode displays it, while ProcessedXml
        ' returns the main element.
        m_xeMainCopy = Base.Misc.CopyXml(m_xeMain)
    End Sub

    'Asks user about approve changes
    Protected Function ApproveChanges() As Boolean
        ' Returns False only on Cancel, which leaves the copy, tables and dirty flag untouched so
        ' the caller can abort.
        ApproveChanges = True
        'Asks user
        Dim dlgres As DialogResult = MessageBox.Show("Do you want to approve changes?", _
         MessageCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If dlgres = DialogResult.Yes Then
            ' Logging must come before Clear, since both log methods iterate these tables.
            LogChangedObjects()
            LogChangedDocuments()
            m_htChangedObjs.Clear()
            m_htChangedDocs.Clear()
            ' No event is raised on Yes; ChangesApproved comes from the Approve button once the
            ' node has approved.
            m_xeMain = Base.Misc.CopyXml(m_xeMainCopy)
            m_fIsDirty = False
        ElseIf dlgres = DialogResult.No Then
            m_xeMainCopy = Base.Misc.CopyXml(m_xeMain)
            m_htChangedObjs.Clear()
            m_htChangedDocs.Clear()
            ' Raised after the working copy is rebuilt from the main element and the tables are
            ' emptied, but before the dirty flag is cleared.
            RaiseEvent ChangesNotApproved(Me, Nothing)
            m_fIsDirty = False
        Else
            ApproveChanges = False
        End If
        Return ApproveChanges
    End Function

    'Add xmlHobject to the log
    Protected Sub AddChangedObject2Log(ByVal xmlId As String, ByVal xmlHobject As XmlElement)
        ' Nothing or empty ids and a Nothing element are ignored. A repeated id replaces the
        ' stored element, so each object is logged once with its latest element; removing first
        ' avoids the exception Hashtable.Add throws on an existing key.
        If xmlId Is Nothing Then
            Exit Sub
        ElseIf xmlId.Length = 0 Then
            Exit Sub
        End If
        If xmlHobject Is Nothing Then
            Exit Sub
        End If
        If m_htChangedObjs.ContainsKey(xmlId) Then m_htChangedObjs.Remove(xmlId)
        m_htChangedObjs.Add(xmlId, xmlHobject)
    End Sub
    Protected Sub AddChangedDocument2Log(ByVal xmlId As String, ByVal xmlDocument As XmlElement)
        ' Same rules as for objects, applied to the document table.
        If xmlId Is Nothing Then
            Exit Sub
        ElseIf xmlId.Length = 0 Then
            Exit Sub
        End If
        If xmlDocument Is Nothing Then
            Exit Sub
        End If
        If m_htChangedDocs.ContainsKey(xmlId) Then m_htChangedDocs.Remove(xmlId)
        m_htChangedDocs.Add(xmlId, xmlDocument)
    End Sub
    'Logs changed elements
    Public Overridable Sub LogChangedObjects()
        Dim ObjElem As XmlElement
        ' Writes one warning per entry through Base.Misc.LogHobject with the object message id and
        ' the output class infos; Hashtable order is unspecified, so entries need not follow edit
        ' order.
        For Each ObjElem In m_htChangedObjs.Values
            Base.Misc.LogHobject(m_ProcNodeUI.ProcNode.Logger, _
             m_ProcNodeUI.ProcNode.NodeName, m_sXMLIDName, _
             Base.ILogWriter.MessageType.WarningMessage, MessageId.ObjectAttributesChangedManually.ToString, _
             "At least one attribute value was manually changed for this object.", ObjElem, _
             m_ProcNodeUI.ProcNode.OutputClassInfos)
        Next
    End Sub
    Public Overridable Sub LogChangedDocuments()
        Dim ObjElem As XmlElement
        ' Documents are logged against the output class infos as well, under the document message
        ' id.
        For Each ObjElem In m_htChangedDocs.Values
            Base.Misc.LogHobject(m_ProcNodeUI.ProcNode.Logger, _
             m_ProcNodeUI.ProcNode.NodeName, m_sXMLIDName, _
             Base.ILogWriter.MessageType.WarningMessage, MessageId.DocumentAttributesChangedManually.ToString, _
             "At least one attribute value was manually changed for this document.", ObjElem, _
             m_ProcNodeUI.ProcNode.OutputClassInfos)
        Next
    End Sub
    'Approve button clicked
    Private Sub btApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btApprove.Click
        ' ApproveClicked fires before the dirty check, so handlers run even if the user then
        ' cancels.
        RaiseEvent ApproveClicked(Me, e)
        If (m_fIsDirty) Then
            ' Cancel aborts the whole approval; otherwise the working copy is handed to CheckDebug
            ' under the OutputUI tag before the node approves.
            If Not ApproveChanges() Then
                Exit Sub
            End If
        End If
        m_ProcNodeUI.ProcNode.CheckDebug(m_xeMainCopy, "OutputUI")
        ' The wait cursor covers only the node call.
        Me.Cursor = New System.Windows.Forms.Cursor(System.Windows.Forms.Cursors.WaitCursor.Handle)
        m_ProcNodeUI.Approve()
        Me.Cursor = New System.Windows.Forms.Cursor(System.Windows.Forms.Cursors.Default.Handle)
        RaiseEvent ChangesApproved(Me, e)
    End Sub

    'Process button clicked
    Private Sub btProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btProcess.Click
        ' From InputValid processing starts at once; from any other state the user must confirm a
        ' rerun.
        If Me.ProcessingState <> Base.ProcessingNodeUI.StateId.InputValid Then
            Dim dlgres As DialogResult = MessageBox.Show("Do you really want to run process in this node again?", _
             MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dlgres = DialogResult.No Then
                Exit Sub
            End If
        End If
        ' The selected id is saved before ProcessClicked and processing, then written back through
        ' CurrentObjectByXmlId afterwards.
        Dim xmlSavedCurrentObject As String = CurrentObjectByXmlId
        RaiseEvent ProcessClicked(Me, e)
        Me.Cursor = New System.Windows.Forms.Cursor(System.Windows.Forms.Cursors.WaitCursor.Handle)
        m_ProcNodeUI.ProcessUI()
        CurrentObjectByXmlId = xmlSavedCurrentObject
        Me.Cursor = New System.Windows.Forms.Cursor(System.Windows.Forms.Cursors.Default.Handle)
        RaiseEvent ProcessFinished(Me, e)
    End Sub

    'Reset button clicked
    Private Sub btReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReset.Click
        ' ResetClicked fires before the confirmation, even if the user then answers No.
        RaiseEvent ResetClicked(Me, e)
        'Asks user
        Dim dlgres As DialogResult = MessageBox.Show("Do you really want to discard all changes?", _
         MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dlgres = DialogResult.Yes Then
            Dim xmlSavedCurrentObject As String = CurrentObjectByXmlId
            'Reset changes
            m_xeMainCopy = Base.Misc.CopyXml(m_xeMain)
            ' New tables replace the old ones, so references taken earlier from ChangedObjects or
            ' ChangedDocuments keep the discarded entries.
            m_htChangedObjs = New Hashtable
            m_htChangedDocs = New Hashtable
            m_fIsDirty = False
            RaiseEvent ChangesNotApproved(Me, Nothing)
            Dim info As Base.ClassInfoCollection = Nothing
            If ShownXml = "Both" Then
                info = m_ProcNodeUI.ProcNode.InputClassInfos
            End If
            tvHier.ShowXml(TreeInput, m_ProcNodeUI.ProcNode.XmlIdName, _
                    m_ProcNodeUI.ProcNode.OutputClassInfos, info)
            lvDocs.ShowXml(DocInput)
            CurrentObjectByXmlId = xmlSavedCurrentObject
            RaiseEvent ResetFinished(Me, e)
        End If
    End Sub

    'Common panel resized
    Private Sub pnCommon_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles CommonPanel.Resize
        ' Forwards the panel's own sender, while the other forwarded events pass Me.
        RaiseEvent CommonPanelResize(sender, e)
    End Sub

    Private Sub tvHier_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHier.Selected
        ' Records each selection in m_XmlId so ShowXml can restore it, then syncs the log to the
        ' same object after ObjectSelected handlers run.
        m_XmlId = CurrentObjectByXmlId
        RaiseEvent ObjectSelected(Me, e)
        rtLog.SetCurrentObject(CurrentObjectByXmlId)
    End Sub
    Private Sub MainSplitter_Move(ByVal sender As Object, ByVal e As EventArgs) Handles MainSplitter.Move
        RaiseEvent MainSplitterMoved(Me, e)
    End Sub

    Private Sub lvDocs_ChangeDocumentClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDocs.ChangeDocumentClick
        ' The chosen file's full path becomes AttachFrom and its bare name becomes Name on the
        ' PhysDoc of the list's current LogDoc; D:\docs\spec.pdf gives AttachFrom D:\docs\spec.pdf
        ' and Name spec.pdf.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        Dim sFullPathName As String
        Dim sSafeFileName As String
        sFullPathName = OpenFileDialog1.FileName
        sSafeFileName = OpenFileDialog1.SafeFileName
        Dim xePhysDoc As XmlElement = CType(DocInput.SelectSingleNode("//LogDocs/LogDoc[@ID='" & lvDocs.LogDocId & "']/PhysDoc"), XmlElement)
        ' With no matching PhysDoc the XML and the dirty flag stay unchanged.
        If xePhysDoc Is Nothing Then
            Exit Sub
        End If
        ' The edit lands in DocInput, which is the input element in Inp and Both modes; the list
        ' is redrawn before the control is marked dirty, and the document table is not updated
        ' here.
        xePhysDoc.SetAttribute("AttachFrom", sFullPathName)
        xePhysDoc.SetAttribute("Name", sSafeFileName)
        lvDocs.ShowXml(DocInput)
        IsDirty = True
    End Sub

    Private Sub lvDocs_AfterSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDocs.SelectedIndexChanged
        RaiseEvent DocSelected(Me, e)
    End Sub

    Private Sub lvDocs_ListDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDocs.ListDoubleClick
        ' Follows the link from the selected LogDoc to its DBObject, takes that object's first
        ' ObjectAttr name and value, and selects the HObject carrying the same pair; the value is
        ' quoted by Quote4XmlSelect while the name is inserted as is.
        Dim xeDBObject As XmlElement = CType(DocInput.SelectSingleNode("//Links/ObjDocLinks/Link[LogDoc/@ID='" & lvDocs.LogDocId & "']/DBObject"), XmlElement)
        If xeDBObject Is Nothing Then
            Exit Sub
        End If
        Dim objAttrInfo As XmlElement = CType(xeDBObject.SelectSingleNode("ObjectAttr"), XmlElement)
        Dim fieldName As String = objAttrInfo.GetAttribute("Name")
        Dim fieldValue As String = objAttrInfo.GetAttribute("Value")
        Dim objXml As XmlElement = CType(DocInput.SelectSingleNode("//HObject[ObjectAttr/@Name='" & fieldName & _
         "' and ObjectAttr/@Value=" & Base.Misc.Quote4XmlSelect(fieldValue) & "]"), XmlElement)
        ' DocDoubleClick is raised only after the tree selection has changed.
        CurrentObjectByXmlId = GetXmlIdValue(objXml)
        RaiseEvent DocDoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Depth-first search over tn and its following siblings: each non-matching node is expanded,
    ''' its children are searched recursively, and it is collapsed again if the id is not below it,
    ''' so only the path to a match stays open. On a match the tree selects the node and the log
    ''' grid selects iRow; Nothing or no match returns False.
    ''' </summary>
    Private Function FindNode(ByVal tn As TreeNode, ByVal sXMLID As String, ByVal iRow As Integer) As Boolean
        Dim boolNextLevel As Boolean = False
        If tn Is Nothing Then Return False
        Do
            ' Tag must hold an XmlElement, whose id is read through GetXmlIdValue.
            If sXMLID = GetXmlIdValue(CType(tn.Tag, XmlElement)) Then
                tvHier.tvHier.SelectedNode = tn
                rtLog.dgLog.Select(iRow)
                Return True
            Else
                tn.Expand()
                If FindNode(tn.FirstNode, sXMLID, iRow) Then
                    Return True
                End If
                tn.Collapse()
            End If
            ' Moves to the next sibling; the loop ends after the last one.
            boolNextLevel = False
            If (Not tn.NextNode Is Nothing) Then
                tn = tn.NextNode
                boolNextLevel = True
            End If
        Loop While boolNextLevel
        Return False
    End Function

    Private Sub rtLog_SelectRow(ByVal sender As Object, ByVal e As Torvirio.Lanmelix.SelectRowEventArgs) Handles rtLog.SelectRow
        ' Collapsing a node that contains the selected node moves the WinForms selection to it, so
        ' the old selection is saved and put back when no node matches.
        Dim currentNode As TreeNode = tvHier.tvHier.SelectedNode
        ' Starting at Nodes(0) and walking its siblings covers every root node.
        If Not FindNode(tvHier.tvHier.Nodes(0), e.XmlId, e.Row) Then
            rtLog.dgLog.UnSelect(e.Row)
            tvHier.tvHier.SelectedNode = currentNode
        End If
    End Sub

End Class
