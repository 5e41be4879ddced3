' Base for XML processing nodes that are chained so that each turns an input XmlElement into an
' output XmlElement. Input is either pushed in through ConsumeXml or SetInput, or pulled from an
' upstream IDataSupplier when no element has been stored. Process then resets the action
' dispatcher, runs ProcessRaw unless the node is interactive, marks the data ready, saves the log,
' writes an optional debug file and pushes the output to the downstream consumer. The
' m_isDataReady flag caches that result, so SupplyXml and GetOutput only process again after a
' SetInput call. The credential helpers raise AskPassword so that a handler can fill the user,
' password and ask fields.
Option Strict On
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO
Imports System.Globalization

Namespace Base

  ''' <summary>
  ''' Event arguments for state change events
  ''' </summary>
  Public Class StateChangeEventArgs
    Inherits EventArgs

    Private m_stateId As ProcessingNodeUI.StateId
    Private m_isInternal As Boolean

    Public Property IsInternal() As Boolean
      Get
        Return m_isInternal
      End Get
      Set(ByVal value As Boolean)
        m_isInternal = value
      End Set
    End Property

    Public Property StateId() As ProcessingNodeUI.StateId
      Get
        Return m_stateId
      End Get
      Set(ByVal value As ProcessingNodeUI.StateId)
        m_stateId = value
      End Set
    End Property

    ''' <summary>
    ''' Both values are stored exactly as given; nothing here checks the state id.
    ''' </summary>
    Public Sub New(ByVal stateId As ProcessingNodeUI.StateId, ByVal isInternal As Boolean)
      m_stateId = stateId
      m_isInternal = isInternal
    End Sub

  End Class

  ''' <summary>
  ''' Event arguments for password request events
  ''' </summary>
  Public Class AskPasswordEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Tells the AskPassword handler which set of fields to fill: Hdoc means HdocUser, HdocPassword
    ''' and AskHdoc; Tobis means the three Tobis properties.
    ''' </summary>
    Private m_passwordtype As PasswordType

    Public Property PasswordType() As PasswordType
      Get
        Return m_passwordtype
      End Get
      Set(ByVal value As PasswordType)
        m_passwordtype = value
      End Set
    End Property

    Public Sub New(ByVal passwordType As PasswordType)
      m_passwordtype = passwordType
    End Sub

  End Class

  ''' <summary>
  ''' This is the abstract base class for all
  ''' information processing nodes
  ''' </summary>
  Public MustInherit Class ProcessingNode
    Implements IDataConsumer, IDataSupplier

    ''' <summary>
    ''' Raised synchronously from GetPasswordForHdoc and GetPasswordForTobis after they clear the
    ''' matching fields. The handler must set the user and password properties and set AskHdoc or
    ''' AskTobis to True to signal an answer, or else the caller throws.
    ''' </summary>
    Public Event AskPassword As EventHandler(Of AskPasswordEventArgs)

    ''' <summary>
    ''' Start mode:
    ''' Start       Start the node immediately
    ''' DoNotStart  Do not start immediately,
    '''             but do some postprocessing
    '''             if restarted during
    '''             step-by-step execution
    ''' </summary>
    Public Enum StartMode
      ''' <summary>
      ''' With Start, SetInput runs Process at once. With DoNotStart it only stores the input and
      ''' clears the ready flag, so a later SupplyXml or GetOutput(Start) does the processing.
      ''' </summary>
      Start
      DoNotStart
    End Enum

    ''' <summary>
    ''' Message ids for log writes: ValidationCallBack uses SCHEMA_ERR for schema warnings, and
    ''' ValidateInputXml uses miValidation for a successful check.
    ''' </summary>
    Private Const miSchemaErr As String = "SCHEMA_ERR"
    Private Const miValidInfo As String = "miValidation"

    Private m_xmlInputElement As XmlElement
    Private m_xmlOutputElement As XmlElement

    ''' <summary>
    ''' Set by Process and cleared by both SetInput overloads. SupplyXml and GetOutput use it to
    ''' skip reprocessing when an output has already been produced for the current input.
    ''' </summary>
    Private m_isDataReady As Boolean = False

    ''' <summary>
    ''' Both collections stay Nothing until InitConfig finds a matching ClassInfo entry. The
    ''' accessor methods throw instead of returning Nothing.
    ''' </summary>
    Private m_InputClassInfos As ClassInfoCollection
    Private m_OutputClassInfos As ClassInfoCollection

    ' XML identity attribute for the node (if any)
    Private m_sXMLIDName As String

    ''' <summary>
    ''' Filled only by InitConfig, and only when an XSDFile entry has Apply="1"; ValidateInputXml
    ''' reads all three.
    ''' </summary>
    Private m_fCheckSchema As Boolean
    Private m_sSchemaFile As String
    Private m_sTargetNamespace As String

    ' Log object for this node
    Private m_Log As ILogWriter = New NullLog()

    ' Is a node interactive ?
    Private m_fInteractive As Boolean = False

    ' Actions taken in case of processing errors
    Private m_Actions As New ActionDispatcher

    ' Downstream and upstream processing nodes
    Private m_NextNode As IDataConsumer
    ''' <summary>
    ''' Consulted only when no input element has been stored, in GetInputXML.
    ''' </summary>
    Private m_PrevNode As IDataSupplier

    ' name of this node
    Private m_sNodeName As String

    ' Debug directory
    Private m_sDebugDir As String = ""

    ' context element
    Private m_xmlContextElement As XmlElement
    ' user name and password used for opening HDOC container and
    ' connecting to TOBIS
    Private m_tobisUser As String
    ''' <summary>
    ''' The handler writes these through the public properties during AskPassword; the two ask flags
    ''' are its success signal.
    ''' </summary>
    Private m_tobisPassword As String
    Private m_askTobis As Boolean
    Private m_HdocUser As String
    Private m_HdocPassword As String
    Private m_askHdoc As Boolean

    Public Property AskHdoc() As Boolean
      Get
        Return m_askHdoc
      End Get
      Set(ByVal value As Boolean)
        m_askHdoc = value
      End Set
    End Property

    Public Property HdocPassword() As String
      Get
        Return m_HdocPassword
      End Get
      Set(ByVal value As String)
        m_HdocPassword = value
      End Set
    End Property

    Public Property HdocUser() As String
      Get
        Return m_HdocUser
      End Get
      Set(ByVal value As String)
        m_HdocUser = value
      End Set
    End Property

    Public Property AskTobis() As Boolean
      Get
        Return m_askTobis
      End Get
      Set(ByVal value As Boolean)
        m_askTobis = value
      End Set
    End Property

    Public Property TobisPassword() As String
      Get
        Return m_tobisPassword
      End Get
      Set(ByVal value As String)
        m_tobisPassword = value
      End Set
    End Property

    Public Property TobisUser() As String
      Get
        Return m_tobisUser
      End Get
      Set(ByVal value As String)
        m_tobisUser = value
      End Set
    End Property

    Public Property CheckSchema() As Boolean
      Get
        Return m_fCheckSchema
      End Get
      Set(ByVal value As Boolean)
        m_fCheckSchema = value
      End Set
    End Property

    Public Property SchemaFile() As String
      Get
        Return m_sSchemaFile
      End Get
      Set(ByVal Value As String)
        m_sSchemaFile = Value
      End Set
    End Property

    Public Property TargetNamespace() As String
      Get
        Return m_sTargetNamespace
      End Get
      Set(ByVal Value As String)
        m_sTargetNamespace = Value
      End Set
    End Property

    Public Property IsInteractive() As Boolean
      Get
        Return m_fInteractive
      End Get
      Set(ByVal Value As Boolean)
        m_fInteractive = Value
      End Set
    End Property

    Public Property DebugDir() As String
      Get
        Return m_sDebugDir
      End Get
      Set(ByVal Value As String)
        m_sDebugDir = Value
      End Set
    End Property

    Public Property ContextElement() As XmlElement
      Get
        Return m_xmlContextElement
      End Get
      Set(ByVal value As XmlElement)
        m_xmlContextElement = value
      End Set
    End Property

    Public Property Actions() As ActionDispatcher
      Get
        Return m_Actions
      End Get
      Set(ByVal value As ActionDispatcher)
        m_Actions = value
      End Set
    End Property

    Public Property NodeName() As String
      Get
        ' The VB string comparison treats Nothing as equal to "", so an unset name also falls back
        ' to ToString(). The result keys log sections and names debug files.
        If m_sNodeName = "" Then
          Return ToString()
        Else
          Return m_sNodeName
        End If
      End Get
      Set(ByVal Value As String)
        m_sNodeName = Value
      End Set
    End Property

    Public ReadOnly Property Logger() As ILogWriter
      Get
        Return m_Log
      End Get
    End Property

    Public ReadOnly Property XmlIdName() As String
      Get
        Return m_sXMLIDName
      End Get
    End Property

    ''' <summary>
    ''' Callers need no null check here, but they must not call this when the configuration has no
    ''' ClassInfo entry for this direction.
    ''' </summary>
    Public Function InputClassInfos() As ClassInfoCollection
      If m_InputClassInfos Is Nothing Then
        Throw New LanmelixException("Input class info is not set")
      Else
        Return m_InputClassInfos
      End If
    End Function

    Public Function OutputClassInfos() As ClassInfoCollection
      If m_OutputClassInfos Is Nothing Then
        Throw New LanmelixException("Output class info is not set")
      Else
        Return m_OutputClassInfos
      End If
    End Function

    Public ReadOnly Property InputXml() As XmlElement
      Get
        Return m_xmlInputElement
      End Get
    End Property

    Private Shared Function CreateConfigSectionForLog(ByVal xeConfig As XmlElement) As XmlElement

      Dim xeRet As XmlElement
      Dim nduList As XmlNodeList
      Dim ndu As XmlNode

      ' we do not store passwords in log
      xeRet = CType(xeConfig.CloneNode(True), XmlElement)

      nduList = xeRet.SelectNodes(".//Security")

      If Not nduList Is Nothing Then
        For Each ndu In nduList
          ndu.ParentNode.RemoveChild(ndu)
        Next
      End If

      Return xeRet

    End Function

    ''' <summary>
    ''' Initialize this node from its configuration entry
    ''' </summary>
    ''' <param name="xmlConfig"></param>
    Public Overridable Sub InitConfig(ByVal xmlConfig As XmlElement)

      ' the xml id name used by this node
      Dim xndu As XmlNode

      ' If DebugDir is absent, the previous value is kept (initially "", which disables debug
      ' files).
      xndu = xmlConfig.SelectSingleNode("DebugDir/@Name")
      If Not xndu Is Nothing Then
        m_sDebugDir = xndu.InnerText
      End If

      ' read the xml id attribute name
      xndu = xmlConfig.SelectSingleNode("ObjectsUniqueId/@Name")
      ' If no ObjectsUniqueId entry exists, the identity attribute defaults to XMLID, which
      ' GetXmlIdValue then reads.
      If xndu Is Nothing Then
        m_sXMLIDName = "XMLID"
      Else
        m_sXMLIDName = xndu.InnerText
      End If

      ' initialize log for this node
      Logger.NewConfig(NodeName, Me.GetType)
      Logger.Write(NodeName, ILogWriter.MessageType.ParamMessage,
        "Config",
        String.Format(CultureInfo.CurrentCulture,
        "Configuration read for node '{0}'", NodeName),
        CreateConfigSectionForLog(xmlConfig))

      Dim xciInput As ClassInfoCollection
      Dim xmlniClassInfo As XmlElement

      ' Input and Output is optional
      m_InputClassInfos = Nothing
      m_OutputClassInfos = Nothing

      'initialize ClassInfoCollections
      For Each xmlniClassInfo In xmlConfig.SelectNodes("ClassInfo")
        ' The Name attribute is handed to Misc.SafeLoadXml, and the loaded document's root element
        ' builds the collection.
        xciInput = New ClassInfoCollection(Misc.SafeLoadXml(
            xmlniClassInfo.GetAttribute("Name")).DocumentElement)
        ' Input="1" is tested before Output="1". An entry with neither flag only fills slots that
        ' are still empty. Example: entry A without flags, then B with Output="1": A fills both
        ' slots, then B replaces the output.
        If xmlniClassInfo.GetAttribute("Input") = "1" Then
          m_InputClassInfos = xciInput
        ElseIf xmlniClassInfo.GetAttribute("Output") = "1" Then
          m_OutputClassInfos = xciInput
        Else
          ' In doubt: Take it as Input
          If m_InputClassInfos Is Nothing Then
            m_InputClassInfos = xciInput
          End If
          If m_OutputClassInfos Is Nothing Then
            m_OutputClassInfos = xciInput
          End If
        End If
      Next

      xndu = xmlConfig.SelectSingleNode("XSDFile")
      If xndu Is Nothing Then
        m_fCheckSchema = False
      Else
        ' An XSDFile entry must have an Apply attribute, and with Apply="1" also Name and
        ' Namespace; a missing one leaves Attributes(...) as Nothing and InnerText fails.
        If xndu.Attributes("Apply").InnerText = "1" Then
          m_sSchemaFile = xndu.Attributes("Name").InnerText
          ' Checking at configuration time makes a bad path fail here rather than on the first
          ' validation.
          If Not File.Exists(m_sSchemaFile) Then
            Throw New LanmelixException(
            String.Format(CultureInfo.CurrentCulture,
            "Declared schema file does not exist: '{0}'.", m_sSchemaFile))
          End If
          m_sTargetNamespace = xndu.Attributes("Namespace").InnerText
          m_fCheckSchema = True
        Else
          m_fCheckSchema = False
        End If
      End If


    End Sub

    Public Sub InitLogger(ByVal logObject As ILogWriter)
      m_Log = logObject
    End Sub

    Public Sub ConsumeXml(ByVal xmlInput As XmlElement) _
      Implements IDataConsumer.ConsumeXml

      ' The push entry point that an upstream node's Process calls; it always processes
      ' immediately.
      SetInput(xmlInput, StartMode.Start)

    End Sub

    Public Function SupplyXml() As XmlElement Implements IDataSupplier.SupplyXml

      ' The pull entry point: the node processes lazily, at most once per input, then returns the
      ' cached output.
      If Not m_isDataReady Then
        Process()
      End If

      Return m_xmlOutputElement

    End Function

    Public Sub Process()

      ' A pushed element takes priority; otherwise the input is pulled from m_PrevNode, which may
      ' itself process first.
      m_xmlInputElement = GetInputXML()

      m_Log.NewSection(NodeName, "Processing for node '" & NodeName & "' started.")
      ' Clears any "apply for all" choices remembered during a previous run, so configured Ask
      ' events prompt again.
      m_Actions.Reset()
      ' In interactive mode ProcessRaw is not called here, so m_xmlOutputElement keeps whatever it
      ' held before. The ready flag is still set, and that value is still passed downstream.
      If Me.m_fInteractive Then
        'ui must call the ProcessRaw and then turn off of IsInteractive
      Else
        m_xmlOutputElement = ProcessRaw(m_xmlInputElement)
      End If
      ' Set before the downstream push, so a SupplyXml call on this node during that push returns
      ' the cached output instead of processing again.
      m_isDataReady = True
      m_Log.Save()
      ' Write output to debug file (if requested)
      If Not m_xmlOutputElement Is Nothing Then
        CheckDebug(m_xmlOutputElement, "Output")
      End If
      ' Each node's Process calls the next node's ConsumeXml, so an entire chain runs
      ' synchronously inside the first Process call.
      If (Not m_NextNode Is Nothing) Then
        ' Start next processing node
        m_NextNode.ConsumeXml(m_xmlOutputElement)
      End If

    End Sub

    ''' <summary>
    ''' The default passes the input through unchanged; derived nodes override it to build their
    ''' output.
    ''' </summary>
    Protected Overridable Function ProcessRaw(ByVal xmlInput As XmlElement) As XmlElement
      Return xmlInput
    End Function

    Public Sub SetInput(ByVal xmlInput As XmlElement, ByVal mode As StartMode)

      ' Passing Nothing makes the next Process pull from the upstream supplier instead.
      m_xmlInputElement = xmlInput
      m_isDataReady = False
      If mode = StartMode.Start Then
        Process()
      End If

    End Sub

    Public Sub SetInput(ByVal supplier As IDataSupplier, ByVal mode As StartMode)

      ' set the previous node that provides XML input
      m_PrevNode = supplier
      ' Clearing the element makes GetInputXML pull from the supplier on the next Process, and
      ' clearing m_isDataReady makes the next pull process again.
      m_xmlInputElement = Nothing
      m_isDataReady = False

      ' With DoNotStart, the supplier is only recorded, and the pull happens when processing is
      ' next triggered.
      If mode = StartMode.Start Then
        Process()
      End If

    End Sub

    ''' <summary>
    ''' Only the reference is stored; the downstream node receives data when this node's Process
    ''' finishes.
    ''' </summary>
    Public Sub SetOutput(ByVal cons As IDataConsumer)
      m_NextNode = cons
    End Sub

    Public Function GetOutput(ByVal mode As StartMode) As XmlElement

      ' With DoNotStart, this returns the current field without processing, which is Nothing or an
      ' earlier output when the data is not ready.
      If Not m_isDataReady And mode = StartMode.Start Then
        Process()
      End If
      Return m_xmlOutputElement

    End Function

    ''' <summary>
    ''' Does nothing when schema checking is off. A failed result throws, which stops processing
    ''' unless a caller catches LanmelixException.
    ''' </summary>
    Public Sub ValidateInputXml(ByVal xmlInput As XmlElement)

      If m_fCheckSchema Then
        ' Uses the schema file and namespace read by InitConfig and passes on only the Result flag
        ' of the returned object.
        If Misc.ValidateXmlWithSchema(xmlInput, m_sSchemaFile, m_sTargetNamespace).Result Then
          m_Log.Write(NodeName, ILogWriter.MessageType.InfoMessage, miValidInfo, "Validation OK")
        Else
          ' Validation failed
          Throw New LanmelixException("Validation failed")
        End If
      End If

    End Sub

    Public Function GetXmlIdValue(ByVal xmlElement As XmlElement) As String
      Return Misc.GetXmlIdValue(xmlElement, m_sXMLIDName)
    End Function

    ''' <summary>
    ''' Validation errors raised while the schema is read throw through ValidationCallBack; warnings
    ''' are only logged.
    ''' </summary>
    Protected Function StringToSchema(ByVal schemaText As String) As XmlSchema
      Dim sr As New StringReader(schemaText)
      Dim vh As ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationCallBack)
      Return XmlSchema.Read(CreateSafeReader(sr), vh)
    End Function

    Protected Function GetXmlSchemaFromFile(ByVal schemaFile As String) As XmlSchema
      Dim vh As ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationCallBack)
      ' The Using blocks dispose the XML reader and then the file stream, even when XmlSchema.Read
      ' throws.
      Using sr As New StreamReader(schemaFile)
        Using xr As XmlReader = CreateSafeReader(sr)
          Return XmlSchema.Read(xr, vh)
        End Using
      End Using
    End Function

    Private Shared Function CreateSafeReader(ByVal reader As TextReader) As XmlReader
      Dim settings As New XmlReaderSettings()
      ' Prohibit makes any DTD in the schema text fail the read, and the null resolver stops
      ' external references from being fetched.
      settings.DtdProcessing = DtdProcessing.Prohibit
      settings.XmlResolver = Nothing
      Return XmlReader.Create(reader, settings)
    End Function

    Private Sub ValidationCallBack(ByVal sender As Object, ByVal args As ValidationEventArgs)
      ' Rethrowing aborts XmlSchema.Read on the first error; warnings are logged under SCHEMA_ERR
      ' and reading continues.
      If args.Severity = XmlSeverityType.Error Then
        Throw args.Exception
      Else
        m_Log.Write(NodeName, ILogWriter.MessageType.WarningMessage, miSchemaErr, args.Message)
      End If
    End Sub

    Private Function GetInputXML() As XmlElement

      ' If used without initializing the input element using SetXMLInput 
      ' this function pulls the Xml from the upstream node
      If m_xmlInputElement Is Nothing Then
        If Not m_PrevNode Is Nothing Then
          m_xmlInputElement = m_PrevNode.SupplyXml()
        End If
      End If

      Return m_xmlInputElement

    End Function

    Public Sub CheckDebug(ByVal xmlElement As XmlElement, ByVal suffix As String)

      Dim sFileName As String

      ' With DebugDir "C:\dbg", node "Import" and suffix "Output", the file is
      ' C:\dbg\Import.Output.xml. The whole owner document is saved, not just this element.
      If Not m_sDebugDir = "" Then
        sFileName = Path.Combine(m_sDebugDir, NodeName & "." & suffix & ".xml")
        xmlElement.OwnerDocument.Save(sFileName)
      End If

    End Sub

    Protected Function GetPasswordForHdoc(ByVal iniFileName As String, ByVal xmlHdocSection As XmlElement) As LanmelixCredentials
      'Ask for password if needed (i.e. hdocsection missing)

      Dim credentials As LanmelixCredentials

      ' Lookup order: credentials already in the context element, then Misc.SelectHdocPassword if
      ' PasswordMode is present, and otherwise the ini file.
      credentials = Misc.CheckUserPasswordPropertyInContext(m_xmlContextElement, Base.PasswordType.Hdoc)
      If credentials Is Nothing Then
        If xmlHdocSection.HasAttribute("PasswordMode") Then
          credentials = Misc.SelectHdocPassword(m_xmlContextElement, xmlHdocSection, iniFileName)
          If Not credentials.Result Then
            ' Cleared before the event so values from an earlier prompt cannot pass as this
            ' answer. With no handler attached, AskHdoc stays False and the code below throws.
            m_askHdoc = False
            m_HdocUser = String.Empty
            m_HdocPassword = String.Empty
            RaiseEvent AskPassword(Me, New AskPasswordEventArgs(PasswordType.Hdoc))
            credentials.UserName = m_HdocUser
            credentials.Password = m_HdocPassword
            If Not m_askHdoc Then
              Throw New LanmelixException("You cannot set Password Mode='ask' in batch mode or You don't give user name in dialog.")
            Else
              ' Storing the answer in the context element lets later calls find it in the first
              ' lookup without prompting again.
              Misc.SetUserPasswordPropertyInContext(credentials.UserName, credentials.Password, m_xmlContextElement, Base.PasswordType.Hdoc)
            End If
          End If
        Else
          credentials = Misc.GetHdocCredentialsFromIni(iniFileName)
        End If
      End If

      Return credentials
    End Function

    Protected Function GetPasswordForTobis(ByVal xmlTobis As XmlElement) As System.Net.NetworkCredential

      Dim credentials As System.Net.NetworkCredential

      'Ask for password if needed (i.e. tobissection missing)
      credentials = Misc.SelectTobisPassword(xmlTobis, m_xmlContextElement)
      ' A Nothing result from Misc.SelectTobisPassword means the user must be asked; the same
      ' clear-raise-check steps as the Hdoc case apply, using AskTobis as the success flag.
      If credentials Is Nothing Then
        m_askTobis = False
        m_tobisUser = ""
        m_tobisPassword = ""
        RaiseEvent AskPassword(Me, New AskPasswordEventArgs(PasswordType.Tobis))
        If Me.m_askTobis Then
          credentials = New System.Net.NetworkCredential
          credentials.Password = m_tobisPassword
          credentials.UserName = m_tobisUser
          Misc.SetUserPasswordPropertyInContext(credentials.UserName, credentials.Password, m_xmlContextElement, Base.PasswordType.Tobis)
        Else
          Throw New LanmelixException("You set Password Mode='ask' in batch mode or You don't give user name in dialog.")
        End If
      End If

      Return credentials
    End Function

  End Class

End Namespace
