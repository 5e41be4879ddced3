Imports System.Xml

Namespace Base

    ''' <summary>
    ''' Is base class for node's action UI which is used, when mode 
    ''' WITH_ACTION is choosen for node.
    ''' </summary>
    ''' <remarks>
    '''   Such a UI class is always connected 1:1 with processing node class.
    '''   After instance of processing node class is created, a host node
    '''   object sets ghe UI node via "NodeUI" property.
    ''' </remarks>
    Public MustInherit Class ProcessingNodeUI

        ''' <summary>State ids of the node UI's state.</summary>
        ''' <remarks>State values must be adjusted, when procedure is changed.</remarks>
        Enum StateId

            NotInit = 0         ' state after instantiation of the host node when 
            ' no InputXML is set yet by host node
            InputValid = 1      ' UI is in this state, when InputXML was set but
            ' Processing was not started yet
            Process = 2         ' state in whioch UI is, when action method is performed by the node
            Ready = 3           ' UI has been processed and is shizwn its result by the Node
            Approved = 4        ' User approve OK
            Invalid = 5         ' InputXML was set, but Input-Xml is not valid for process

        End Enum

        Private m_oHostNode As ProcessingNode      ' Host node, which does the processing
        Private m_NodeUI As UserControl     ' Winforms user control object
        Private m_InputXMLCopy As XmlElement ' XmlElement contains input xml
        Private m_State As StateId = StateId.NotInit 'current state of the node's UI
        Public Event StateChanged As EventHandler(Of StateChangeEventArgs)

        Public Property InputXmlCopy() As XmlElement
            Get
                Return m_InputXMLCopy
            End Get
            Set(ByVal value As XmlElement)
                m_InputXMLCopy = value
            End Set
        End Property

        Public Property HostNode() As ProcessingNode
            Get
                Return m_oHostNode
            End Get
            Set(ByVal value As ProcessingNode)
                m_oHostNode = value
            End Set
        End Property

        Public Property ProcState() As StateId
            Get
                Return m_State
            End Get

            Set(ByVal value As StateId)
                ' External setting goes through the same path as internal changes, so the control
                ' is updated and StateChanged is raised, with isInternal False.
                StateChange(value, False)
            End Set
        End Property

        ''' <summary>
        ''' Wrapper method for ProcessUIRaw() method with exception handling.
        ''' </summary>
        Public Sub ProcessUI()
            CallMethodWithExceptionHandler(AddressOf ProcessUIRaw, StateId.Ready)
        End Sub

        ''' <summary>
        ''' Display standart exception handling dialog.
        ''' </summary>
        ''' <param name="e">Exception to be handled.</param>
        ''' <returns>
        ''' Return DialogResult.Yes if application should continue running
        ''' (exception is ignored). Returns DialogResult.No if otherwise.
        ''' </returns>
        Private Shared Function DisplayExceptionHandlingDialog(ByVal e As Exception) As DialogResult

            Using dlg As New ErrorDialog

                dlg.Message.Rtf = PrepareRtfMsgForException(e)
                dlg.Details.Text = e.ToString
                Return dlg.ShowDialog
            End Using

        End Function

        ''' <summary>
        ''' Format exception's message for Rtf representation.
        ''' </summary>
        Private Shared Function PrepareRtfMsgForException(ByVal e As Exception) As String

            Dim cultInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

            ' Literal RTF braces are doubled because String.Format reads single braces as
            ' placeholders. With texts A, B, C the result is "{\rtf1 A\par {\b B}\par C}", so the
            ' exception message is shown in bold between the two fixed sentences.
            Return String.Format(cultInfo, "{{\rtf1 {0}\par {{\b {1}}}\par {2}}}", _
                Misc.Quote4Rtf("Following error occured during processing of current node:"), _
                Misc.Quote4Rtf(e.Message), _
                Misc.Quote4Rtf("You can try to continue work with application or abort it."))

        End Function

        ''' <summary>
        ''' To be overriden in child classes.
        ''' </summary>
        Protected Overridable Sub ProcessUIRaw()
            ' Derived classes that override this should call MyBase to keep the log section for
            ' the node.
            HostNode.Logger.SelectSection( _
                            HostNode.NodeName, _
                            "Processing for node '" + HostNode.NodeName + "' started.")
        End Sub

        ''' <summary>
        ''' Perform Close-method (psiblly mit UI loeschen) for host node.
        ''' </summary>
        Public Overridable Sub Close()

        End Sub

        ''' <summary>
        ''' Wrapper method for ApproveRaw() with exception handling.
        ''' </summary>
        Public Sub Approve()
            CallMethodWithExceptionHandler(AddressOf ApproveRaw, StateId.Approved)
        End Sub

        Private Delegate Sub ParamLessMethod()

        ''' <summary>
        ''' Runs Meth2Call and keeps the state machine in step: the state is Process during the call
        ''' and ResState after a normal return. If the user continues after an error, the state goes
        ''' back to what it was before the call. If the user aborts, a LanmelixException "ABORT"
        ''' wrapping the original is thrown and the state stays Process.
        ''' </summary>
        Private Sub CallMethodWithExceptionHandler(ByVal Meth2Call As ParamLessMethod, ByVal ResState As StateId)

            ' Captured before the switch to Process, because that is the state restored when the
            ' user chooses to continue.
            Dim initState As StateId = m_State
            Dim handleException As Boolean = False
            StateChange(StateId.Process, True)
            Try
                Meth2Call()
            Catch e As Exception

                ' Only Yes counts as continue. Any other result of the dialog, including closing
                ' it, aborts.
                If DisplayExceptionHandlingDialog(e) = DialogResult.Yes Then
                    HostNode.Logger.Write( _
                         HostNode.NodeName, _
                         ILogWriter.MessageType.ErrorMessage, _
                         "miExcIntercept", _
                         "Following exception was intercepted: " + e.ToString)
                    ' Only a flag is set here; the state is restored after the Try block, next to
                    ' the success path.
                    handleException = True
                Else
                    Throw New LanmelixException("ABORT", e)
                End If

            End Try

            If handleException Then
                StateChange(initState, True)
            Else
                StateChange(ResState, True)
            End If

        End Sub

        Protected Overridable Sub ApproveRaw()
            HostNode.Logger.SelectSection( _
                    HostNode.NodeName, _
                    "Processing for node '" + HostNode.NodeName + "' started.")
        End Sub

        ''' <summary>
        ''' Same storage as HostNode, under a second name.
        ''' </summary>
        Public Property ProcNode() As ProcessingNode
            Get
                Return HostNode
            End Get
            Set(ByVal value As ProcessingNode)
                HostNode = value
            End Set
        End Property

        Public Property NodeUI() As UserControl
            Get
                Return m_NodeUI
            End Get
            Set(ByVal value As UserControl)
                m_NodeUI = value
            End Set
        End Property

        Public Overridable Sub SetUIParameters(ByVal xmlParameters As XmlElement)

        End Sub

        Public Overridable Sub SetInputXml(ByVal inputXml As XmlElement)
            ' XmlElement is a reference type, so this keeps the caller's element itself. Changes
            ' made by either side are seen by the other. The state becomes InputValid without any
            ' check of the content.
            m_InputXMLCopy = inputXml
            StateChange(StateId.InputValid, True)
        End Sub

        ''' <summary>
        ''' The field is written first, so ChangeUIStateForControl and the StateChanged handlers
        ''' already read the new value through ProcState. The control is updated before the handlers
        ''' run.
        ''' </summary>
        Private Sub StateChange(ByVal stateToSet As StateId, ByVal isInternal As Boolean)
            m_State = stateToSet
            ChangeUIStateForControl(stateToSet)
            RaiseEvent StateChanged(Me, New StateChangeEventArgs(stateToSet, isInternal))
        End Sub

        ''' <summary>
        ''' This method is called by the handling a corresponging Action-Ask-Event
        ''' </summary> 
        ''' <param name="sender"></param>
        ''' <param name="e">eventhandlerparameters</param>
        ''' <remarks></remarks>
        Public Sub AskForAction(ByVal sender As Object, ByVal e As ActionAskEventArgs)

            Dim dispat As ActionDispatcher
            Using ask As New ActionAsk

            ' sender must be an ActionDispatcher, or CType throws InvalidCastException.
            dispat = CType(sender, ActionDispatcher)
            ask.Init(e.EventId, e.Context)

            ' If the dialog ends with anything but OK, the dispatcher's LastAction and ApplyForAll
            ' are left as they were.
            If ask.ShowDialog = DialogResult.OK Then
                dispat.LastAction = ask.ReturnAction
                dispat.ApplyForAll = ask.Apply4All
            End If
            End Using

        End Sub

        Protected MustOverride Sub ChangeUIStateForControl(ByVal stateId As StateId)

        ''' <summary>
        ''' Icon to be shown to user before action is started (node is in INACTIVE-state).
        ''' </summary>
        Public MustOverride ReadOnly Property NodeStateIcon() As Icon

        ''' <summary>
        ''' Accept button - if present - for all interface
        ''' </summary>
        Public MustOverride ReadOnly Property AcceptButton() As System.Windows.Forms.IButtonControl

        ''' <summary>
        ''' Called ... to make an grapihcal representation for the node.
        ''' 
        ''' If ONeph do not hascorresponging User Interface, method
        ''' derive must do nothing.
        ''' </summary>
        Public MustOverride Sub Show()

        ''' <summary>
        ''' Called by the node each time, if it is entered IsValid=False state.
        ''' 
        ''' If NODE has corresponding User Interfacwe, method must remove it
        ''' data input options etc. from the screen and set associated user control
        ''' to Visible-False mode.
        ''' </summary>
        Public MustOverride Sub InvalidateInput()

        ''' <summary>
        ''' Called by the node, if it is completley inot VALID state.
        ''' 
        ''' Should perform any consistency and correctness checks with given InputXml.
        ''' </summary>
        Public MustOverride Sub ValidateInput()

        ''' <summary>
        ''' Property may be read by the node, if it is any object which 
        ''' ist tobe processed by this form.
        ''' </summary>
        ''' <remarks>Nodes do not do any assumption about particular way, in
        '''  which UserForm collects and organizes this information.</remarks>
        Public MustOverride Property CurrentObjectXmlId() As String

        ''' <summary>
        ''' Called, when UserControl is ...ready and should return Output XML.
        ''' </summary>
        Public MustOverride Function OutputXml() As XmlElement

    End Class

    ''' <summary>
    ''' Constructor arguments that are not passed stay Nothing. Header and message default to "".
    ''' </summary>
    Public Class ContextForEvent

        Implements IEventContext

        Private m_ClassInfos As ClassInfoCollection
        Private m_XmlHObject As XmlElement
        Private m_Header As String = ""
        Private m_Message As String = ""
        Private m_ActionsDescription As Hashtable

        Public ReadOnly Property ClassInfos() As ClassInfoCollection
            Get
                Return m_ClassInfos
            End Get
        End Property


        Public Property XmlHobject() As XmlElement
            Get
                Return m_XmlHObject
            End Get
            Set(ByVal Value As XmlElement)
                m_XmlHObject = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Without class info or an object element, Context returns an empty table.
        ''' </summary>
        Public Sub New(ByVal header As String, ByVal message As String, ByVal actionsDescription As Hashtable)
            MyBase.New()
            m_ClassInfos = Nothing
            m_XmlHObject = Nothing
            m_Header = header
            m_Message = message
            m_ActionsDescription = actionsDescription
        End Sub

        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
        End Sub
        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement, ByVal header As String)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
            m_Header = header
        End Sub

        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement, ByVal header As String, _
                ByVal message As String)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
            m_Header = header
            m_Message = message
        End Sub

        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement, ByVal header As String, _
                ByVal message As String, ByVal actionsDescription As Hashtable)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
            m_Header = header
            m_Message = message
            m_ActionsDescription = actionsDescription
        End Sub

        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement, ByVal header As String, _
                ByVal actionsDescription As Hashtable)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
            m_Header = header
            m_ActionsDescription = actionsDescription
        End Sub

        Public Sub New(ByVal classInfos As ClassInfoCollection, ByVal xmlHobject As XmlElement, ByVal actionsDescription As Hashtable)
            MyBase.New()
            m_ClassInfos = classInfos
            m_XmlHObject = xmlHobject
            m_ActionsDescription = actionsDescription
        End Sub

        ''' <summary>
        ''' A new table is built on each call. It is empty when no object element is set.
        ''' </summary>
        Public Function Context() As Hashtable Implements IEventContext.Context
            Dim objClass As ClassInfo
            Dim Values As Collection
            Dim Field As DictionaryEntry
            Dim objClsContext As New Hashtable

            If Not IsNothing(m_XmlHObject) Then
                Dim strClass As String = m_XmlHObject.GetAttribute("Class")

                ' Needs m_ClassInfos when m_XmlHObject is set. The 'Class' attribute must match a
                ' ClassName exactly, because Item(String) compares case-sensitively and returns
                ' Nothing when there is no match.
                objClass = m_ClassInfos.Item(strClass)
                objClsContext.Add("ObjCls", strClass)
                objClsContext.Add("GUID", Misc.GetGuidValue(m_XmlHObject, objClass))
                Values = Misc.GetKeyValuesCollection(m_XmlHObject, objClass).Result

                For Each Field In objClass.IdBlockFields
                    ' Values must hold an entry under each id-block field name. Hashtable.Add
                    ' throws ArgumentException when a field is named "ObjCls" or "GUID", since
                    ' those keys are already present.
                    objClsContext.Add(Field.Key, Values.Item(Field.Key))
                Next

            End If

            Return objClsContext

        End Function

        Public Function Header() As String Implements IEventContext.Header
            Return m_Header
        End Function

        Public Function Message() As String Implements IEventContext.Message
            Return m_Message
        End Function


        Public Function ActionsDescription() As Hashtable Implements IEventContext.ActionsDescription
            Return m_ActionsDescription
        End Function

    End Class

End Namespace
