' Defines node UIs built on UI4Common, each pairing a specialised control (GenericUI, MatchUI or
' ValidateUI) with its host node type. UI4Match answers its matching node's AskMatchObj event
' during processing through a modal dialog. UI4Update splits its input into data and TOBIS action
' sections, can register objects with TOBIS, and imports the data when approved. UI4Validate opens
' linked spots in an external editor through late-bound COM and waits for a notification before it
' offers to accept the changes.
Imports System.Xml.XPath
Imports Torvirio.Lanmelix.Base

Public Class UI4Generic
    Inherits UI4Common

    Public Sub New()
        MyBase.New()
        Me.CommonUI = New GenericUI(Me)
        ' NodeUI must be set after CommonUI; in the other order it would receive Nothing.
        Me.NodeUI = CommonUI
    End Sub

End Class

Public Class UI4Match
    Inherits UI4Common

    Private m_xeHDocExport As System.Xml.XmlElement
    ''' <summary>
    ''' Declared WithEvents so that assigning it attaches AskForMatchObject; it is only assigned in
    ''' ProcessUIRaw, so no match dialog can appear before the first run.
    ''' </summary>
    Private WithEvents m_pnMatchNode As MatchingNode

    Public Sub New()
        MyBase.New()
        Me.CommonUI = New MatchUI(Me)
        Me.NodeUI = CommonUI
    End Sub

    Public ReadOnly Property MatchingNode() As MatchingNode
        Get
            Return CType(Me.HostNode, MatchingNode)
        End Get
    End Property

    Protected Overrides Sub ProcessUIRaw()
        ' Assigned before SetInput starts the node, so the handler is already attached if the node
        ' raises AskMatchObj.
        m_pnMatchNode = Me.MatchingNode
        Me.HostNode.SetInput(Misc.CopyXml(InputXmlCopy), ProcessingNode.StartMode.Start)
        ' The base processing is not called here; instead a log section named after the node is
        ' selected before the log is reloaded.
        HostNode.Logger.SelectSection(HostNode.NodeName, "Processing for node '" & Me.HostNode.NodeName & "' started.")
        Me.CommonUI.ReloadLog(Me.HostNode.Logger.CurrentSection)
        Dim xeResOutput As System.Xml.XmlElement
        xeResOutput = Me.HostNode.GetOutput(ProcessingNode.StartMode.DoNotStart)
        ' The left pane shows the node's exported XML rather than its input.
        m_xeHDocExport = Me.MatchingNode.ExportedXml
        Me.CommonUI.ShowXml(m_xeHDocExport, xeResOutput)
    End Sub

    Public Function ReadSiblings(ByVal xmlHobject As System.Xml.XmlElement, ByVal xmlHobjectTree As System.Xml.XmlElement) As System.Xml.XmlElement
        Return Me.MatchingNode.ReadSiblings(xmlHobject, xmlHobjectTree)
    End Function


    ''' <summary>
    ''' Builds the export identity from the first key that IdBlockFields enumerates for the
    ''' element's Class. For example, Class "Pipe" with first id field "Code" and a child ObjectAttr
    ''' Name="Code" Value="42" gives ObjectInfo("Pipe", "Code", "42").
    ''' </summary>
    Public Function InitExportObject(ByVal xmlHobject As System.Xml.XmlElement) As ObjectInfo
        Dim strClassName As String
        Dim strIdFieldName, strIdFieldValue As String

        strIdFieldName = ""
        strClassName = xmlHobject.GetAttribute("Class")
        For Each entry As DictionaryEntry In HostNode.OutputClassInfos().Item(strClassName).IdBlockFields()
            strIdFieldName = CStr(entry.Key)
            Exit For
        Next
        strIdFieldValue = xmlHobject.SelectSingleNode(
            "ObjectAttr[@Name='" & strIdFieldName & "']/@Value").InnerText
        InitExportObject = New ObjectInfo(strClassName, strIdFieldName, strIdFieldValue)
    End Function


    ''' <summary>
    ''' Returns the first element anywhere under xmlHierarchy that matches the template's key
    ''' fields, or Nothing when the template is Nothing or nothing matches.
    ''' </summary>
    Public Function GetHobjectByIdBlock( _
        ByVal xmlTemplateHobject As System.Xml.XmlElement, _
        ByVal xmlHierarchy As System.Xml.XmlElement) _
        As System.Xml.XmlElement
        Dim strXPath As String
        Dim xmlResult As System.Xml.XmlElement = Nothing

        If xmlTemplateHobject Is Nothing Then

        Else
            ' The leading "//" makes the key path match at any depth below the hierarchy element.
            strXPath = "//" + _
                Misc.CreateDBObjectXPathByKey(xmlTemplateHobject, HostNode.OutputClassInfos(), False)
            xmlResult = xmlHierarchy.SelectSingleNode(strXPath)
        End If

        Return xmlResult
    End Function

    ''' <summary>
    ''' The answer goes back onto the sending node, not into the event args: OK stores the chosen
    ''' object and a count of 1, Cancel sets the count to 0, and any other dialog result leaves the
    ''' node unchanged.
    ''' </summary>
    Protected Sub AskForMatchObject(ByVal sender As Object, _
               ByVal eventArgs As AskMatchedObjectEventArgs) Handles m_pnMatchNode.AskMatchObj

        Using frmMatchObjects As New MatchObjects
        Dim objNode As MatchingNode = CType(sender, MatchingNode)

        frmMatchObjects.Init(eventArgs.ObjectsFoundInHdocDB, eventArgs.ClassName, eventArgs.XmlInputHobject, eventArgs.IdFieldName, eventArgs.MatchedList)
        Select Case frmMatchObjects.ShowDialog()
            Case DialogResult.OK
                objNode.Hobject = frmMatchObjects.FoundHobject
                objNode.NumberOfMatchedObjects = 1

            Case DialogResult.Cancel
                objNode.NumberOfMatchedObjects = 0

        End Select
        End Using
    End Sub

End Class

Public Class UI4Update
    Inherits UI4Common
    Private m_xeHObjects As System.Xml.XmlElement
    Private m_xeTOBISActions As System.Xml.XmlElement
    Public ReadOnly Property UpdateNode() As UpdateNode
        Get
            Return CType(Me.HostNode, UpdateNode)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.CommonUI = New GenericUI(Me)
        ' The approve button is relabelled because approving this node performs the final import.
        Me.CommonUI.btApprove.Text = "Finish"
        Me.CommonUI.ttCommonUI.SetToolTip(Me.CommonUI.btApprove, "Finish LANMELIX processing")
        Me.NodeUI = Me.CommonUI
    End Sub

    ''' <summary>
    ''' This node never receives its input through SetInput; it works on a copy of the input and
    ''' pulls two sections out of it by element name.
    ''' </summary>
    Protected Overrides Sub ProcessUIRaw()
        Dim xeHObjects As System.Xml.XmlElement

        HostNode.Logger.SelectSection(HostNode.NodeName, "Processing for node '" & Me.HostNode.NodeName & "' started.")
        Me.CommonUI.ReloadLog(Me.HostNode.Logger.CurrentSection)
        xeHObjects = Misc.CopyXml(InputXmlCopy)
        ' Kept for ApproveRaw, which imports this section, so approval relies on an earlier run of
        ' this method.
        m_xeHObjects = UpdateNode.GetXmlNode(xeHObjects, "TorvirioDataExchangeFormat")
        m_xeTOBISActions = UpdateNode.GetXmlNode(xeHObjects, "TOBISActions")
        Me.UpdateNode.ValidateInputXml(xeHObjects)
        ' Schema validation of the actions runs only when CheckSchema is false, and registration
        ' only when TOBIS is available; both are skipped when there is no TOBISActions section.
        If Not m_xeTOBISActions Is Nothing Then
            If Not Me.UpdateNode.CheckSchema Then
                UpdateNode.ValidateTobisActions(m_xeTOBISActions)
            End If
            If Me.UpdateNode.TobisAvailable Then
                Me.UpdateNode.RegisterObjectsInTobis(m_xeTOBISActions, m_xeHObjects)
            End If
        End If


        Me.CommonUI.ShowXml(InputXmlCopy, m_xeHObjects)
    End Sub

    Protected Overrides Sub ApproveRaw()
        MyBase.ApproveRaw()
        Me.UpdateNode.ImportObjectsToHdoc(m_xeHObjects)
        ' The state is set explicitly after the import, so an exception from ImportObjectsToHdoc
        ' leaves the state unchanged and no success message is shown.
        ProcState = StateId.Approved
        MessageBox.Show("LANMELIX Pipeline Process successfully finished import to HyperDoc", "LANMELIX PP", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class

Public Class UI4Validate
    Inherits UI4Common

    ''' <summary>
    ''' The values of both enums are passed as plain integers to the editor's COM methods, so they
    ''' follow declaration order (External = 0, Bottom = 3), and reordering the members changes what
    ''' the editor receives.
    ''' </summary>
    Public Enum DocConnection
        External
        Internal
    End Enum

    Public Enum [Move]
        Top
        Up
        Down
        Bottom
    End Enum

    ''' <summary>
    ''' Passed to the editor when the composite document is reopened; its OnNotified event is what
    ''' brings control back to this node.
    ''' </summary>
    Private WithEvents m_NotificationSink As VB6Comp.NotificationSink

    Public ReadOnly Property ValidateNode() As ValidateNode
        Get
            ' Casts ProcNode, unlike the other node UIs, which cast HostNode.
            Return CType(Me.ProcNode, ValidateNode)
        End Get
    End Property

    Public ReadOnly Property ValidateUI() As ValidateUI
        Get
            Return CType(Me.CommonUI, ValidateUI)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.CommonUI = New ValidateUI(Me)
        Me.NodeUI = CommonUI
        m_NotificationSink = New VB6Comp.NotificationSink
    End Sub

    Public Overrides Function OutputXml() As System.Xml.XmlElement
        Return Me.CommonUI.ProcessedXml
    End Function

    Public Overrides Sub Show()
    End Sub

    Public Overrides Sub SetUIParameters(ByVal xmlParameters As System.Xml.XmlElement)
        Me.CommonUI.SetUIParameters(xmlParameters)
    End Sub

    ''' <summary>
    ''' Writes the linked spots to an overlay file, builds a composite document in the external
    ''' editor from that overlay and an optional background file, saves it as a .TCD file, and
    ''' reopens it with a notification sink so that editing can be accepted later.
    ''' </summary>
    Friend Sub ProcessEdit()
        Dim hTDoc As Object
        Dim hCompDoc As Object
        Dim hSEditApp As Object
        Dim hRvcApp As Object
        Dim hCreatedDoc As Object
        Dim tcdFileName As String
        Dim reply As Object
        Dim tdocWinHandle As IntPtr

        Dim replyCopyToFile As Short
        Dim replyLogicalToPhysical As SaveSpotsFromLogicalDocumentReplyData

        If Me.ValidateUI.WorkSpots.Spots Is Nothing Then
            MsgBox("Object not linked to any document.", MsgBoxStyle.OkOnly, "TDXMPP - TFMO Validate Node")
            Exit Sub
        End If
        ' The reply supplies both the overlay path and the background path used below.
        replyLogicalToPhysical = Me.ValidateUI.WorkSpots.SaveSpotsFromLogicalDocument()
        If Not replyLogicalToPhysical.Result Then
            MsgBox("Saving overlay drawing to file failed.", MsgBoxStyle.OkOnly, "TDXMPP - TFMO Validate Node")
            Exit Sub
        End If

        hSEditApp = CreateObject("TSLSuperEdit.AppHandle")
        hRvcApp = hSEditApp.RvcApp
        Dim slist() As Process
        'get the process related to the application
        slist = System.Diagnostics.Process.GetProcessesByName("SEdit")
        'Check each process's main window handle against the application's window handle
        For Each p As Process In slist
            tdocWinHandle = p.MainWindowHandle
            If tdocWinHandle.ToInt32 = hRvcApp.WindowHandle Then
                'AppActivate the application using the procid
                AppActivate(p.Id)
                Exit For
            End If
        Next p

        hTDoc = hRvcApp.OpenDocument(replyLogicalToPhysical.OverlayPath)

        If (hTDoc Is Nothing) Then
            AppActivate(Process.GetCurrentProcess.Id)
            MsgBox("Cannot create composite document.", MsgBoxStyle.OkOnly, "TDXMPP - TFMO Validate Node")
            Exit Sub
        End If

        hCompDoc = hTDoc.CompositeDoc
        hCreatedDoc = hCompDoc.FindElement(replyLogicalToPhysical.OverlayPath)
        If Not hCreatedDoc Is Nothing Then
            hCreatedDoc.ElementName = "Overlay"
        End If
        hCompDoc.DocName = "HyperDoc"

        If System.IO.File.Exists(replyLogicalToPhysical.BackgroundPath) Then
            ' The read-only flag is cleared first, and the background is then added as an external
            ' element and moved to the bottom so that it lies beneath the overlay.
            System.IO.File.SetAttributes(replyLogicalToPhysical.BackgroundPath, System.IO.File.GetAttributes(replyLogicalToPhysical.BackgroundPath) And Not (vbReadOnly))
            hCreatedDoc = hCompDoc.CRMAddFileEx(replyLogicalToPhysical.BackgroundPath, "Background", Torvirio.Lanmelix.UI4Validate.DocConnection.External, 2)
            hCreatedDoc.MoveElement(Torvirio.Lanmelix.UI4Validate.Move.Bottom)
        End If

        ' The composite is saved next to the overlay with the extension replaced, so "spots.ovl"
        ' becomes "spots.TCD".
        tcdFileName = System.IO.Path.ChangeExtension(replyLogicalToPhysical.OverlayPath, ".TCD")
        reply = hCompDoc.CopyToFile(tcdFileName)
        replyCopyToFile = reply

        ' The temporary document is closed and released; only the saved .TCD file is reopened for
        ' editing, and only when CopyToFile returned 0.
        hRvcApp.CloseDocument(hTDoc)

        If System.Runtime.InteropServices.Marshal.IsComObject(hTDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(hTDoc)

        If (replyCopyToFile = 0) Then
            hRvcApp.OpenDocumentWithNotification(tcdFileName, m_NotificationSink)
            ProcState = ProcessingNodeUI.StateId.Ready
        Else
            AppActivate(Process.GetCurrentProcess.Id)
            MsgBox("Cannot create composite document.", MsgBoxStyle.OkOnly, "TDXMPP - TFMO Validate Node")
        End If
    End Sub

    ''' <summary>
    ''' Runs when the editor notifies; Yes reloads the spots into the logical document, marks the UI
    ''' dirty and redraws them, and in both cases the state becomes Invalid so the node has to be
    ''' validated again.
    ''' </summary>
    Private Sub m_NotificationSink_OnNotified(ByRef MsgId As Integer) Handles m_NotificationSink.OnNotified

        AppActivate(Process.GetCurrentProcess.Id)
        If MsgBox("Do you want to accept changes?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TDXMPP - TFMO Validate Node") = MsgBoxResult.Yes Then
            Me.ValidateUI.WorkSpots.LoadSpotsToLogDoc()
            Me.ValidateUI.IsDirty = True
            Me.ValidateUI.ShowSpots()
        End If
        ProcState = ProcessingNodeUI.StateId.Invalid
    End Sub

    ''' <summary>
    ''' Validation goes through the UI's own ValidState rather than setting ProcState directly as
    ''' the base class does.
    ''' </summary>
    Public Overrides Sub ValidateInput()
        Me.ValidateUI.ValidState(True)
    End Sub
End Class
