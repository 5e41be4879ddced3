' Declares a read-only contract exposing an event's context, header, message and action
' descriptions.
Namespace Base
	Public Interface IEventContext
		Function Context() As Hashtable
		Function Header() As String
		Function Message() As String
		Function ActionsDescription() As Hashtable
	End Interface
End Namespace
