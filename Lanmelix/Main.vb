Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Torvirio.Lanmelix.Base

''' <summary>
''' The start of the Lanmelix pipeline. It reads the command line (StartingArguments), checks the
''' licence, and runs the configured nodes over the input: in batch it pushes the input through
''' the chain, interactively it shows the nodes' screens in MainTabs; then it writes the last
''' node's output and the XML log.
''' </summary>
Public Class Main

    ''' <summary>
    ''' One configured node and, in an interactive run, its screen.
    ''' </summary>
    Public Class MetaNodeDescr
        Private m_ProcNode As ProcessingNode
        Private m_ProcNodeUI As ProcessingNodeUI

        Public Property ProcNode() As ProcessingNode
            Get
                Return m_ProcNode
            End Get
            Set(ByVal value As ProcessingNode)
                m_ProcNode = value
            End Set
        End Property

        Public Property ProcNodeUI() As ProcessingNodeUI
            Get
                Return m_ProcNodeUI
            End Get
            Set(ByVal value As ProcessingNodeUI)
                m_ProcNodeUI = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Returns 0 on success, and 1 for a bad command line, a refused licence or a failed run.
    ''' </summary>
    <STAThread()> _
    Public Shared Function Main(ByVal args() As String) As Integer
        Dim saArgs As StartingArguments
        Try
            saArgs = StartingArguments.Parse(args)
        Catch ex As ArgumentException
            Console.WriteLine("Error: " & ex.Message)
            Console.WriteLine(StartingArguments.Usage)
            Return 1
        End Try

        OemInfo.OemInit()
        Try
            If Not OemInfo.LicenseAvailable() Then
                If saArgs.IsBatch Then
                    Console.WriteLine(OemInfo.LicenseMessage())
                Else
                    MsgBox(OemInfo.LicenseMessage(), MsgBoxStyle.Critical, "LANMELIX")
                End If
                Return 1
            End If
            Return Run(saArgs)
        Finally
            OemInfo.OemClose()
        End Try
    End Function

    ''' <summary>
    ''' Everything after the licence check. An FI2 input with several properties is first split
    ''' into one file per property beside the input (in_0001.xml, in_0002.xml, ...), and each is run
    ''' in turn with its own output and log (result_0001.xml and log_0001.xml, ...). Returns 0 when
    ''' every run succeeded, else 1.
    ''' </summary>
    Public Shared Function Run(ByVal args As StartingArguments) As Integer
        Dim xdInput As XmlDocument
        Dim alParts As ArrayList
        Try
            xdInput = Misc.SafeLoadXml(args.InputFile)
            alParts = SplitInput(args, xdInput)
        Catch ex As Exception
            Return Fail(args, New XmlLog, ex)
        End Try
        If alParts.Count < 2 Then Return RunOne(args, xdInput)

        Dim iResult As Integer = 0
        For i As Integer = 1 To alParts.Count
            iResult = Math.Max(iResult, RunOne(args.ForPart(CStr(alParts(i - 1)), PartName(args.OutputFile, i), PartName(args.LogFile, i)), Nothing))
        Next
        Return iResult
    End Function

    ''' <summary>
    ''' The files of the split input, or fewer than two when the input is run whole.
    ''' </summary>
    Private Shared Function SplitInput(ByVal args As StartingArguments, ByVal xdInput As XmlDocument) As ArrayList
        Dim version As StartingArguments.XmlVersion = StartingArguments.GetXmlVersion(xdInput)
        If version = StartingArguments.XmlVersion.Other Then Return New ArrayList

        Dim splitter As New XmlSplitter
        splitter.Init(xdInput, version, New DirectoryInfo(Path.GetDirectoryName(args.InputFile)), Path.GetFileNameWithoutExtension(args.InputFile))
        Dim alParts As ArrayList = splitter.SplitXml()
        If alParts.Count = 1 Then File.Delete(CStr(alParts(0)))
        Return alParts
    End Function

    Private Shared Function PartName(ByVal fileName As String, ByVal part As Integer) As String
        Return Path.Combine(Path.GetDirectoryName(fileName), String.Format(CultureInfo.InvariantCulture, "{0}_{1:0000}{2}", _
                            Path.GetFileNameWithoutExtension(fileName), part, Path.GetExtension(fileName)))
    End Function

    ''' <summary>
    ''' One run over the input file; xdInput is its document when the caller has loaded it already.
    ''' </summary>
    Private Shared Function RunOne(ByVal args As StartingArguments, ByVal xdInput As XmlDocument) As Integer
        Dim xmlLog As New XmlLog
        Dim log As New CombinedLog
        log.LogName = args.LogFile
        log.Add(xmlLog)
        If args.IsBatch Then log.Add(New ConsoleLog)

        Try
            If xdInput Is Nothing Then xdInput = Misc.SafeLoadXml(args.InputFile)
            Dim xdConfig As XmlDocument = LoadConfiguration(args)
            Dim xdContext As XmlDocument = CreateContext(args, xdConfig)
            Dim alNodes As List(Of MetaNodeDescr) = CreateNodes(args, xdConfig, xdContext, log)
            If args.IsBatch Then
                RunBatch(alNodes, xdInput, args.OutputFile)
                Console.WriteLine("Output: {0}, log: {1}", args.OutputFile, args.LogFile)
            Else
                Dim run As New InteractiveRun(args, alNodes, log)
                run.Run(xdInput, xdConfig, xdContext, xmlLog.Document)
            End If
            log.Save()
            Return 0
        Catch ex As Exception
            Return Fail(args, xmlLog, ex)
        End Try
    End Function

    ''' <summary>
    ''' The configuration, validated, with its macros expanded ($(PredefinedMacroInputDir) and
    ''' $(PredefinedMacroOutputDir) are the folders of the input and output files), and the files it
    ''' names validated.
    ''' </summary>
    Private Shared Function LoadConfiguration(ByVal args As StartingArguments) As XmlDocument
        Dim vrd As ValidateReplyData = Misc.ValidateXmlConfigFile(args.ConfigFile)
        If Not vrd.Result Then Throw New LanmelixException("The configuration is not valid: " & vrd.ValidationMessage)

        Dim xdConfig As XmlDocument = Misc.SafeLoadXml(args.ConfigFile)
        Dim htPredefined As New Hashtable
        htPredefined.Add("PredefinedMacroInputDir", Path.GetDirectoryName(args.InputFile))
        htPredefined.Add("PredefinedMacroOutputDir", Path.GetDirectoryName(args.OutputFile))
        ConfigMacros.ResolveMacros(xdConfig, htPredefined)

        Dim vcfrd As ValidateConfigFilesReplyData = Misc.ValidateConfigFiles(xdConfig.DocumentElement)
        If vcfrd.Result <> ValidateConfigFilesResult.ValidationOk Then
            Throw New LanmelixException("A file named in the configuration is not valid (" & vcfrd.Result.ToString & "): " & vcfrd.ValidationMessage)
        End If
        Return xdConfig
    End Function

    ''' <summary>
    ''' The context every node reads: TOBIS is available (a node's own setting can only turn it
    ''' off), UpdateObjects as the first Channel of the configuration sets it, and the command line.
    ''' </summary>
    Private Shared Function CreateContext(ByVal args As StartingArguments, ByVal xdConfig As XmlDocument) As XmlDocument
        Dim xdContext As New XmlDocument
        xdContext.LoadXml("<ApplicationEnvironment><Properties/><Args/></ApplicationEnvironment>")
        Misc.SetPropertyInContext(xdContext, Misc.ContextTobisPropertyName, "1")
        Dim xnUpdate As XmlNode = xdConfig.SelectSingleNode("//Channel/@UpdateObjects")
        If xnUpdate IsNot Nothing Then Misc.SetPropertyInContext(xdContext, Misc.ContextUpdateObjects, xnUpdate.Value)

        Dim xeArgs As XmlElement = CType(xdContext.SelectSingleNode("/ApplicationEnvironment/Args"), XmlElement)
        xeArgs.SetAttribute("CurDir", args.CurrentDirectory)
        Dim saNames() As String = {"Input", "Output", "Config", "Log"}
        Dim saValues() As String = {args.InputFile, args.OutputFile, args.ConfigFile, args.LogFile}
        For i As Integer = 0 To saNames.Length - 1
            Dim xeArg As XmlElement = CType(xeArgs.AppendChild(xdContext.CreateElement("CmdArg")), XmlElement)
            xeArg.SetAttribute("name", saNames(i))
            xeArg.SetAttribute("value", saValues(i))
        Next
        xeArgs.SetAttribute("count", saNames.Length.ToString(CultureInfo.InvariantCulture))
        Return xdContext
    End Function

    ''' <summary>
    ''' Creates the nodes of /TDXMPPConfiguration/Nodes/Node in order:
    ''' &lt;Node Name="..." Class="Torvirio.Lanmelix.InputNode" [Assembly="LanmelixExportNode"]
    ''' [UIClass="Torvirio.Lanmelix.UI4Generic"] [Mode="WITH_ACTION"]&gt;. Without Assembly the class
    ''' is the pipeline's own; a WITH_ACTION node has a screen (UIClass) in an interactive run.
    ''' </summary>
    Private Shared Function CreateNodes(ByVal args As StartingArguments, ByVal xdConfig As XmlDocument, _
                                        ByVal xdContext As XmlDocument, ByVal log As ILogWriter) As List(Of MetaNodeDescr)
        Dim alNodes As New List(Of MetaNodeDescr)
        For Each xeNode As XmlElement In xdConfig.SelectNodes("/TDXMPPConfiguration/Nodes/Node")
            Dim mnd As New MetaNodeDescr
            mnd.ProcNode = CType(CreateInstance(xeNode.GetAttribute("Assembly"), xeNode.GetAttribute("Class")), ProcessingNode)
            mnd.ProcNode.NodeName = xeNode.GetAttribute("Name")
            mnd.ProcNode.InitLogger(log)
            mnd.ProcNode.ContextElement = xdContext.DocumentElement
            If Not args.IsBatch Then AddHandler mnd.ProcNode.AskPassword, AddressOf AskPassword
            mnd.ProcNode.InitConfig(xeNode)
            If Not args.IsBatch AndAlso xeNode.GetAttribute("Mode") = "WITH_ACTION" Then
                mnd.ProcNodeUI = CType(CreateInstance("", xeNode.GetAttribute("UIClass")), ProcessingNodeUI)
                mnd.ProcNodeUI.HostNode = mnd.ProcNode
                AddHandler mnd.ProcNode.Actions.ActionAsk, AddressOf mnd.ProcNodeUI.AskForAction
                mnd.ProcNodeUI.SetUIParameters(CType(xeNode.SelectSingleNode("UIConfig"), XmlElement))
            End If
            alNodes.Add(mnd)
        Next
        If alNodes.Count = 0 Then Throw New LanmelixException("The configuration names no node (/TDXMPPConfiguration/Nodes/Node).")
        Return alNodes
    End Function

    Private Shared Function CreateInstance(ByVal assemblyName As String, ByVal className As String) As Object
        Dim asm As [Assembly] = GetType(Main).Assembly
        If assemblyName <> "" Then asm = [Assembly].Load(assemblyName)
        Dim o As Object = asm.CreateInstance(className)
        If o Is Nothing Then
            Throw New LanmelixException(String.Format(CultureInfo.CurrentCulture, "There is no class '{0}' in the assembly '{1}'.", className, asm.GetName().Name))
        End If
        Return o
    End Function

    ''' <summary>
    ''' Asks the user for the HyperDoc or TOBIS login a node needs; an empty user name leaves the
    ''' node without an answer.
    ''' </summary>
    Private Shared Sub AskPassword(ByVal sender As Object, ByVal e As AskPasswordEventArgs)
        Dim node As ProcessingNode = CType(sender, ProcessingNode)
        Dim credentials As LanmelixCredentials = Misc.AskForPassword(e.PasswordType.ToString & " login for node '" & node.NodeName & "'")
        If String.IsNullOrEmpty(credentials.UserName) Then Return
        If e.PasswordType = PasswordType.Hdoc Then
            node.HdocUser = credentials.UserName
            node.HdocPassword = credentials.Password
            node.AskHdoc = True
        Else
            node.TobisUser = credentials.UserName
            node.TobisPassword = credentials.Password
            node.AskTobis = True
        End If
    End Sub

    ''' <summary>
    ''' Chains the nodes, pushes the input through them, and saves the last node's output.
    ''' </summary>
    Private Shared Sub RunBatch(ByVal alNodes As List(Of MetaNodeDescr), ByVal xdInput As XmlDocument, ByVal outputFile As String)
        For i As Integer = 0 To alNodes.Count - 2
            alNodes(i).ProcNode.SetOutput(alNodes(i + 1).ProcNode)
        Next
        alNodes(0).ProcNode.SetInput(xdInput.DocumentElement, ProcessingNode.StartMode.Start)

        SaveOutput(alNodes(alNodes.Count - 1).ProcNode.GetOutput(ProcessingNode.StartMode.DoNotStart), outputFile)
    End Sub

    Private Shared Sub SaveOutput(ByVal xeOutput As XmlElement, ByVal outputFile As String)
        Dim xdOutput As New XmlDocument
        xdOutput.AppendChild(xdOutput.ImportNode(xeOutput, True))
        xdOutput.Save(outputFile)
    End Sub

    ''' <summary>
    ''' The interactive run: MainTabs with one tab per node screen. Nodes without a screen run on
    ''' their own between the screens. An approved screen hands its output to the next screen, and
    ''' the last approval writes the output and the log. Run throws when the user aborts in an
    ''' error dialog, or closes the window before the last approval.
    ''' </summary>
    Private Class InteractiveRun
        Private m_Args As StartingArguments
        Private m_alNodes As List(Of MetaNodeDescr)
        Private m_Log As ILogWriter
        Private m_alScreens As New List(Of ProcessingNodeUI)
        Private m_MainTabs As MainTabs
        Private m_fFinished As Boolean
        Private m_exAbort As Exception

        Public Sub New(ByVal args As StartingArguments, ByVal alNodes As List(Of MetaNodeDescr), ByVal log As ILogWriter)
            m_Args = args
            m_alNodes = alNodes
            m_Log = log
        End Sub

        Public Sub Run(ByVal xdInput As XmlDocument, ByVal xdConfig As XmlDocument, ByVal xdContext As XmlDocument, ByVal xdLog As XmlDocument)
            Dim tabInfos As New Collection(Of TabInfo)
            Dim xnlNodes As XmlNodeList = xdConfig.SelectNodes("/TDXMPPConfiguration/Nodes/Node")
            For i As Integer = 0 To m_alNodes.Count - 1
                Dim ui As ProcessingNodeUI = m_alNodes(i).ProcNodeUI
                If ui Is Nothing Then Continue For
                ui.InvalidateInput()
                Dim ti As New TabInfo
                ti.TabCaption = CType(xnlNodes(i), XmlElement).GetAttribute("Name")
                Dim xnCaption As XmlNode = xnlNodes(i).SelectSingleNode("UIConfig/@Caption")
                If xnCaption IsNot Nothing AndAlso xnCaption.Value <> "" Then ti.TabCaption = xnCaption.Value
                ti.TabDescription = "Node '" & ui.HostNode.NodeName & "' (" & ui.HostNode.GetType().FullName & ")"
                ti.Id = i
                ti.NodeUI = ui
                ti.StateIcon = ui.NodeStateIcon
                ti.StateId = ui.ProcState
                tabInfos.Add(ti)
                m_alScreens.Add(ui)
            Next
            If m_alScreens.Count = 0 Then
                HandOn(0, xdInput.DocumentElement)
                Return
            End If

            m_MainTabs = New MainTabs(tabInfos)
            m_MainTabs.SetFileNames(m_Args.ConfigFile, m_Args.InputFile, m_Args.OutputFile, m_Args.LogFile)
            m_MainTabs.SetContextXml(xdContext)
            m_MainTabs.SetStatInputDocument(xdLog)
            m_MainTabs.SetProcessingNodeCollection(New ArrayList(m_alNodes))
            For Each ui As ProcessingNodeUI In m_alScreens
                AddHandler ui.StateChanged, AddressOf StateChanged
            Next
            HandOn(0, xdInput.DocumentElement)

            AddHandler Application.ThreadException, AddressOf ThreadException
            Try
                Application.Run(m_MainTabs)
            Finally
                RemoveHandler Application.ThreadException, AddressOf ThreadException
            End Try
            If m_exAbort IsNot Nothing Then Throw m_exAbort
            If Not m_fFinished Then Throw New LanmelixException("The window was closed before the last approval.")
        End Sub

        ''' <summary>
        ''' Runs the nodes without a screen from node i on over xeInput, then gives the result to
        ''' the next screen; past the last node it writes the output and the log.
        ''' </summary>
        Private Sub HandOn(ByVal i As Integer, ByVal xeInput As XmlElement)
            While i < m_alNodes.Count AndAlso m_alNodes(i).ProcNodeUI Is Nothing
                m_alNodes(i).ProcNode.SetInput(xeInput, ProcessingNode.StartMode.Start)
                xeInput = m_alNodes(i).ProcNode.GetOutput(ProcessingNode.StartMode.DoNotStart)
                i += 1
            End While
            If i < m_alNodes.Count Then
                Dim ui As ProcessingNodeUI = m_alNodes(i).ProcNodeUI
                ui.SetInputXml(xeInput)
                ui.ValidateInput()
                m_MainTabs.SelectedTabIndex = m_alScreens.IndexOf(ui)
            Else
                SaveOutput(xeInput, m_Args.OutputFile)
                m_Log.Save()
                m_fFinished = True
            End If
        End Sub

        ''' <summary>
        ''' Shows a screen's state on its tab. A screen whose data was invalidated (the Validate
        ''' screen after an edit session) is validated again; the screen's own approval hands its
        ''' output on.
        ''' </summary>
        Private Sub StateChanged(ByVal sender As Object, ByVal e As StateChangeEventArgs)
            Dim ui As ProcessingNodeUI = CType(sender, ProcessingNodeUI)
            m_MainTabs.SetNodeStateIcon(ui.NodeStateIcon, e.StateId, m_alScreens.IndexOf(ui))
            If e.StateId = ProcessingNodeUI.StateId.Invalid Then ui.ValidateInput()
            If e.StateId = ProcessingNodeUI.StateId.Approved AndAlso e.IsInternal Then
                HandOn(m_alNodes.FindIndex(Function(mnd As MetaNodeDescr) mnd.ProcNodeUI Is ui) + 1, ui.OutputXml())
            End If
        End Sub

        ''' <summary>
        ''' An exception out of a screen's handler ends the run: "ABORT" is the user's choice in
        ''' the error dialog, any other is shown first in the dialog that only aborts.
        ''' </summary>
        Private Sub ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
            If e.Exception.Message <> "ABORT" Then
                Dim dlg As New ErrorDialog(True)
                dlg.Message.Text = e.Exception.Message
                dlg.Details.Text = e.Exception.ToString
                dlg.ShowDialog()
            End If
            m_exAbort = e.Exception
            m_MainTabs.IsUserAbort = True
            Application.ExitThread()
        End Sub
    End Class

    ''' <summary>
    ''' Reports a failed run on the console and in the log, and gives the exit code 1.
    ''' </summary>
    Private Shared Function Fail(ByVal args As StartingArguments, ByVal xmlLog As XmlLog, ByVal ex As Exception) As Integer
        Dim sMsg As String = ex.Message
        Dim exInner As Exception = ex.InnerException
        While exInner IsNot Nothing
            sMsg &= " " & exInner.Message
            exInner = exInner.InnerException
        End While
        Console.WriteLine("Error: " & sMsg)
        xmlLog.Write("Lanmelix", ILogWriter.MessageType.ErrorMessage, "RunFailed", sMsg)
        Try
            xmlLog.Save(args.LogFile)
        Catch exSave As Exception
            Console.WriteLine("Error: " & exSave.Message)
        End Try
        Return 1
    End Function

End Class
