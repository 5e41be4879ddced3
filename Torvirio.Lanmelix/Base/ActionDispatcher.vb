Imports System.Xml
Imports System.Globalization

Namespace Base

  ''' <summary>
  ''' Event arguments for ActionAskEvent
  ''' </summary>
  Public Class ActionAskEventArgs
    Inherits EventArgs

    Private m_eventId As String
    Private m_context As IEventContext

    Public Property Context() As IEventContext
      Get
        Return m_context
      End Get
      Set(ByVal value As IEventContext)
        m_context = value
      End Set
    End Property

    Public Property EventId() As String
      Get
        Return m_eventId
      End Get
      Set(ByVal Value As String)
        m_eventId = Value
      End Set
    End Property

    Public Sub New(ByVal eventId As String, ByVal context As IEventContext)

      m_eventId = eventId
      m_context = context

    End Sub

  End Class

  ''' <summary>
  ''' Class for processing different types of errors
  ''' that occurred during processing a node
  ''' </summary>
  Public Class ActionDispatcher

    ''' <summary>
    ''' Ask defers the choice to the ActionAsk handler.
    ''' </summary>
    Public Enum Action
      Skip
      FixXml
      Abort
      Ask
      FixTobis
      FixDB
      Proceed
    End Enum
    ''' <summary>
    ''' m_Storage holds configured actions and m_Default holds answers remembered with ApplyForAll,
    ''' both keyed by event id.
    ''' </summary>
    Private m_Storage As New Hashtable
    Private m_Default As New Hashtable
    Private m_context As IEventContext
    Private m_lastAction As Action
    Private m_applyForAll As Boolean

    Public Event ActionAsk As EventHandler(Of ActionAskEventArgs)

    Public Property ApplyForAll() As Boolean
      Get
        Return m_applyForAll
      End Get
      Set(ByVal Value As Boolean)
        m_applyForAll = Value
      End Set
    End Property
    Public Property LastAction() As Action
      Get
        Return m_lastAction
      End Get
      Set(ByVal Value As Action)
        m_lastAction = Value
      End Set
    End Property

    ''' <summary>
    ''' Nothing leaves both tables empty, so every event resolves to Abort. Action names are
    ''' case-insensitive, and 'fix' is an alias of 'fixxml'.
    ''' </summary>
    Public Sub Init(ByVal xmlActions As XmlElement)

      If xmlActions Is Nothing Then
        Exit Sub
      End If

      Dim act As Action
      Dim eventXmlId As String, eventXmlAction As String
      Dim xmlneEvent As XmlElement

      For Each xmlneEvent In xmlActions.SelectNodes("Event")
        eventXmlId = xmlneEvent.GetAttribute("Id")
        eventXmlAction = xmlneEvent.GetAttribute("Action")
        Select Case eventXmlAction.ToLower(CultureInfo.CurrentCulture)
          Case "skip"
            act = Action.Skip
          Case "fix", "fixxml"
            act = Action.FixXml
          Case "abort"
            act = Action.Abort
          Case "ask"
            act = Action.Ask
          Case "fixtobis"
            act = Action.FixTobis
          Case "fixdb"
            act = Action.FixDB
          Case "proceed"
            act = Action.Proceed
          Case Else
            Throw New LanmelixException(String.Format(
              CultureInfo.CurrentCulture,
              "Invalid 'Action' value ('{0}') for 'Event' with 'Id': '{1}'.",
              eventXmlAction, eventXmlId))
        End Select
        ' Hashtable.Add throws on a repeated Id, so each event can be configured only once, and a
        ' second Init with the same ids also throws.
        m_Storage.Add(eventXmlId, act)
        m_Default.Add(eventXmlId, Action.Ask)
      Next


    End Sub

    ''' <summary>
    ''' Reset the default actions to ASK without modifying the explicitly given actions
    ''' (this will force an ASK when the next action is issued)
    ''' </summary>
    Public Sub Reset()

      Dim eventId As Object
      'Delete the default actions, but not the configured ones. This will cause a pop-up window to
      'ask for the action to be taken again (this time when occurs the first action)
      For Each eventId In m_Storage.Keys
        ' Only m_Default changes here, so the loop over m_Storage keys stays valid.
        m_Default(eventId) = Action.Ask
      Next
    End Sub

    Public Property Context() As IEventContext
      Get
        Return m_context
      End Get
      Set(ByVal Value As IEventContext)
        m_context = Value
      End Set
    End Property

    ''' <summary>
    ''' An unknown id gives Abort. Otherwise a configured action other than Ask is returned first,
    ''' then a remembered answer, and only then is the handler asked.
    ''' </summary>
    Default Public ReadOnly Property GetAction(ByVal eventId As String) As Action
      Get
        If Not m_Storage.Contains(eventId) Then
          Return Action.Abort
        End If

        'The action has been assigned
        If CType(m_Storage(eventId), Action) <> Action.Ask Then
          Return CType(m_Storage(eventId), Action)
        End If

        'The default action has been assigned
        If CType(m_Default(eventId), Action) <> Action.Ask Then
          Return CType(m_Default(eventId), Action)
        End If

        'In this case we need to ask the user (we need to show a dialog)
        m_lastAction = Action.Abort
        m_applyForAll = False

        RaiseEvent ActionAsk(Me, New ActionAskEventArgs(eventId, m_context))

        'Update the default 
        If m_applyForAll Then
          m_Default(eventId) = m_lastAction
        End If

        Return m_lastAction

      End Get
    End Property

    ''' <summary>
    ''' Ask has no label and maps to an empty string.
    ''' </summary>
    Public Shared Function Act2String(ByVal action As Action) As String

      Select Case action
        Case Action.Abort
          Return "Abort"
        Case Action.FixTobis
          Return "Fix in TOBIS"
        Case Action.FixXml
          Return "Fix in XML"
        Case Action.Skip
          Return "Skip object"
        Case Action.FixDB
          Return "Fix in Database"
        Case Else
          Return ""
      End Select

    End Function

  End Class
End Namespace
