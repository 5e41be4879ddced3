' Defines XML-serializable request results. The base type carries a result code and an error
' message, and each subclass adds either an integer id or an XML element. The XmlInclude
' attributes let XmlSerializer write and read either subclass wherever the base type is declared,
' marking each instance with its concrete type.
Imports System.Xml
Imports System.Xml.Serialization

<XmlType(Namespace:="http://Torvirio/TOBIS")> _
<XmlInclude(GetType(RequestResultWithId))> _
<XmlInclude(GetType(RequestResultWithXml))> _
Public Class RequestResult
	''' <summary>
	''' When never set, the code is 0 and the message is Nothing.
	''' </summary>
	Private result_code As Integer
	Private error_message As String

	Public Property ResultCode() As Integer
		Get
			Return result_code
		End Get
		Set(ByVal Value As Integer)
			result_code = Value
		End Set
	End Property

	Public Property ErrorMessage() As String
		Get
			Return error_message
		End Get
		Set(ByVal Value As String)
			error_message = Value
		End Set
	End Property

End Class

<XmlType(Namespace:="http://Torvirio/TOBIS")> _
Public Class RequestResultWithId
	Inherits RequestResult

	Private m_id As Integer

	Public Property Id() As Integer
		Get
			Return m_id
		End Get
		Set(ByVal Value As Integer)
			m_id = Value
		End Set
	End Property

End Class

<XmlType(Namespace:="http://Torvirio/TOBIS")> _
Public Class RequestResultWithXml
	Inherits RequestResult


	Private m_xml As XmlElement

	Public Property Xml() As XmlElement
		Get
			Return m_xml
		End Get
		Set(ByVal Value As XmlElement)
			m_xml = Value
		End Set
	End Property

End Class
