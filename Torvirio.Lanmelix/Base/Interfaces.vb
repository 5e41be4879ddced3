' Declares the logging contract and the result codes of configuration-file validation. Each write
' is tagged with a node id, a message type and a message id, and can carry identifying data as a
' dictionary or as an XML element. Entries are grouped into sections that are started or selected
' by message.
Imports System.Xml
Namespace Base
    Public Interface ILogWriter
        ''' <summary>
        ''' Members take the values 0 to 5 in declaration order, so reordering or inserting one
        ''' renumbers the rest.
        ''' </summary>
        Enum MessageType
            ErrorMessage
            WarningMessage
            StatusMessage
            InfoMessage
            DebugMessage
            ParamMessage
        End Enum

        Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, ByVal messageId As String, ByVal message As String)
        Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, ByVal messageId As String, ByVal message As String, ByVal objectClass As String, ByVal objectIdentification As System.Collections.IDictionary)
        Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, ByVal messageId As String, ByVal message As String, ByVal xmlIdentification As XmlElement)
        Sub SelectSection(ByVal nodeId As String, ByVal message As String)
        Sub NewSection(ByVal nodeId As String, ByVal message As String)
        Sub NewConfig(ByVal nodeId As String, ByVal type As Type)
        ''' <summary>
        ''' Exposes the section as an XmlElement, so callers work with the log as XML.
        ''' </summary>
        ReadOnly Property CurrentSection() As XmlElement
        Sub Save()
        Sub Save(ByVal fileName As String)
    End Interface
    ''' <summary>
    ''' ValidationOk is 0, so an unassigned variable of this type holds ValidationOk rather than an
    ''' error value.
    ''' </summary>
    Public Enum ValidateConfigFilesResult
        ValidationOk
        DBConfigNotValid
        ClassInfoNotValid
    End Enum
End Namespace
