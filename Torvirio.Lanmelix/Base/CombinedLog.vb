Imports System.Xml

Namespace Base

''' <summary>
''' Fans every ILogWriter call out to each log passed to Add, in the order they were added. A log
''' added twice receives every call twice, and with no logs added each call does nothing.
''' </summary>
Public Class CombinedLog
    Implements ILogWriter
    '----------------------------------------------------------
    Private m_logsCollection As New Collection()
    '----------------------------------------------------------
    Public Sub Add(ByVal log As ILogWriter)
        m_logsCollection.Add(log)
    End Sub
    '----------------------------------------------------------
    Private m_fileName As String
    ''' <summary>
    ''' Holds only the file name that the parameterless Save passes to every member log. No member
    ''' log reads it otherwise.
    ''' </summary>
    Public Property LogName() As String
        Get
            Return Me.m_fileName
        End Get
        Set(ByVal Value As String)
            Me.m_fileName = Value
        End Set
    End Property
    '----------------------------------------------------------
    Private Sub WriteRaw(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                         ByVal messageId As String, ByVal message As String, _
                         Optional ByVal objectClass As String = "", _
                         Optional ByVal objectIndentification As IDictionary = Nothing, _
                         Optional ByVal xmlIdentification As XmlElement = Nothing)
        ' Sends the call to whichever overload matches the extra data given, so each log formats
        ' it its own way. A dictionary wins over an XML element if both are set, but the public
        ' overloads never pass both.
        For Each log As ILogWriter In m_logsCollection
            If objectIndentification IsNot Nothing Then
                log.Write(nodeId, messageType, _
                                   messageId, message, objectClass, objectIndentification)
            ElseIf xmlIdentification IsNot Nothing Then
                log.Write(nodeId, messageType, _
                                   messageId, message, xmlIdentification)
            Else
                log.Write(nodeId, messageType, _
                                   messageId, message)
            End If
        Next
    End Sub
    '----------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String) Implements ILogWriter.Write
        WriteRaw(nodeId, messageType, messageId, message)
    End Sub
    '----------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal objectClass As String, ByVal objectIdentification As System.Collections.IDictionary) _
                    Implements ILogWriter.Write
        ' Passes objectClass only together with the dictionary. When objectIdentification is
        ' Nothing, WriteRaw falls back to the XML or plain overload and drops the class.
        WriteRaw(nodeId, messageType, messageId, message, objectClass, objectIdentification)
    End Sub
    '----------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal xmlIdentification As XmlElement) Implements ILogWriter.Write
        WriteRaw(nodeId, messageType, messageId, message, , , xmlIdentification)
    End Sub
    '----------------------------------------------------------
    Public Sub SelectSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.SelectSection
        For Each log As ILogWriter In m_logsCollection
            log.SelectSection(nodeId, message)
        Next
    End Sub
    '----------------------------------------------------------
    Public ReadOnly Property CurrentSection() As XmlElement Implements ILogWriter.CurrentSection
        Get
            ' Returns the first non-Nothing section in Add order. ConsoleLog and NullLog always
            ' return Nothing, so with an XmlLog added its section is what callers get.
            For Each log As ILogWriter In m_logsCollection
                If Not (log.CurrentSection Is Nothing) Then
                    Return log.CurrentSection
                End If
            Next
            '
            Return Nothing
        End Get
    End Property
    '----------------------------------------------------------
    Public Sub NewSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.NewSection
        For Each log As ILogWriter In m_logsCollection
            log.NewSection(nodeId, message)
        Next
    End Sub
    '----------------------------------------------------------
    Public Sub NewConfig(ByVal nodeId As String, ByVal type As System.Type) Implements ILogWriter.NewConfig
        For Each log As ILogWriter In m_logsCollection
            log.NewConfig(nodeId, type)
        Next
    End Sub
    '----------------------------------------------------------
    Public Sub Save() Implements ILogWriter.Save
        For Each log As ILogWriter In m_logsCollection
            ' Turns the parameterless Save into Save(LogName) on each member, so each log saves
            ' under the same name. XmlLog skips saving when LogName is Nothing or empty.
            log.Save(Me.LogName)
        Next
    End Sub
    '----------------------------------------------------------
    Public Sub Save(ByVal fileName As String) Implements ILogWriter.Save
        For Each log As ILogWriter In m_logsCollection
            log.Save(fileName)
        Next
    End Sub
    '----------------------------------------------------------
End Class

End Namespace
