' Declares paired contracts: one side produces an XmlElement, the other accepts one.
Imports System.Xml
Namespace Base
	Public Interface IDataSupplier
		Function SupplyXml() As XmlElement
	End Interface

	Public Interface IDataConsumer
		Sub ConsumeXml(ByVal xmlInput As XmlElement)
	End Interface
End Namespace
