Imports System.Xml
Imports System.Globalization

Namespace Base

''' <summary>
''' Builds one XmlDocument whose Log root holds Node and Configuration children. Messages go into
''' whichever element m_xeCur points at.
''' </summary>
Public Class XmlLog
    Implements ILogWriter

    Private m_xdLog As XmlDocument
    Private m_xeLog As XmlElement
    ''' <summary>
    ''' Target for every Write. It starts as the Log root and is moved by SelectSection, NewSection
    ''' and NewConfig, so messages written before any section call land directly under Log.
    ''' </summary>
    Private m_xeCur As XmlElement
    '-----------------------------------------------------------------
    Public Sub New()
        m_xdLog = New XmlDocument()
        m_xeLog = DirectCast(m_xdLog.AppendChild(m_xdLog.CreateElement("Log")), XmlElement)
        ' The "s" format gives a sortable timestamp like yyyy-MM-ddTHH:mm:ss, whatever the current
        ' culture.
        m_xeLog.SetAttribute("StartTime", DateTime.Now.ToString("s", CultureInfo.CurrentCulture))
        m_xeCur = m_xeLog
    End Sub
    '-----------------------------------------------------------------
    Public Sub SelectSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.SelectSection
        ' Reuses an existing Node with this NodeName, and then message is not stored. Otherwise it
        ' appends a new Node at the end of Log.
        m_xeCur = FindSection(nodeId)
        If m_xeCur Is Nothing Then
            m_xeCur = DirectCast(m_xeLog.AppendChild(m_xdLog.CreateElement("Node")), XmlElement)
            m_xeCur.SetAttribute("NodeName", nodeId)
            m_xeCur.SetAttribute("Time", DateTime.Now.ToString("s", CultureInfo.CurrentCulture))
            m_xeCur.SetAttribute("Msg", message)
        End If
    End Sub
    '-----------------------------------------------------------------
    Public ReadOnly Property Document() As XmlDocument
        Get
            Return m_xdLog
        End Get
    End Property
    '-----------------------------------------------------------------
    Public ReadOnly Property CurrentSection() As XmlElement Implements ILogWriter.CurrentSection
        Get
            Return m_xeCur
        End Get
    End Property
    '-----------------------------------------------------------------
    Private Function FindSection(ByVal nodeId As String) As XmlElement
        ' The name is compared here, not in an XPath literal, so one with an apostrophe is found.
        For Each xe As XmlElement In m_xeLog.SelectNodes("Node")
            If xe.GetAttribute("NodeName") = nodeId Then Return xe
        Next
        Return Nothing
    End Function
    '-----------------------------------------------------------------
    Public Sub NewSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.NewSection
        ' Replaces a same-named Node instead of reusing it, so earlier entries for that node are
        ' discarded. Only the first match is removed.
        Dim xrSection As XmlElement
        xrSection = FindSection(nodeId)
        If xrSection IsNot Nothing Then
            m_xeLog.RemoveChild(xrSection)
        End If

        m_xeCur = DirectCast(m_xeLog.AppendChild(m_xdLog.CreateElement("Node")), XmlElement)
        m_xeCur.SetAttribute("NodeName", nodeId)
        m_xeCur.SetAttribute("Time", DateTime.Now.ToString("s", CultureInfo.CurrentCulture))
        m_xeCur.SetAttribute("Msg", message)
    End Sub
    '-----------------------------------------------------------------
    Public Sub NewConfig(ByVal nodeId As String, ByVal type As Type) Implements ILogWriter.NewConfig
        ' Always appends a new Configuration element, even for a repeated name, and makes it the
        ' target for following writes.
        m_xeCur = DirectCast(m_xeLog.AppendChild(m_xdLog.CreateElement("Configuration")), XmlElement)
        m_xeCur.SetAttribute("Time", DateTime.Now.ToString("s", CultureInfo.CurrentCulture))
        m_xeCur.SetAttribute("Name", nodeId)
        m_xeCur.SetAttribute("Class", type.ToString)
        m_xeCur.SetAttribute("Assembly", type.Assembly.ToString)
        m_xeCur.SetAttribute("CodeBase", type.Assembly.CodeBase)
    End Sub
    '-----------------------------------------------------------------
    Private Sub WriteRaw(ByVal messageType As ILogWriter.MessageType, _
                         ByVal messageId As String, _
                         ByVal message As String, _
                         Optional ByVal objectClass As String = "", _
                         Optional ByVal objectIndentification As IDictionary = Nothing, _
                         Optional ByVal xmlIdentification As XmlElement = Nothing)
        ' Maps each of the six message types to its element name, for example ErrorMessage to an
        ' Error element.
        Dim sMsgElemName As String
        sMsgElemName = ""
        Select Case messageType
            Case ILogWriter.MessageType.ErrorMessage
                sMsgElemName = "Error"
            Case ILogWriter.MessageType.InfoMessage
                sMsgElemName = "Info"
            Case ILogWriter.MessageType.StatusMessage
                sMsgElemName = "Status"
            Case ILogWriter.MessageType.WarningMessage
                sMsgElemName = "Warning"
            Case ILogWriter.MessageType.DebugMessage
                sMsgElemName = "Debug"
            Case ILogWriter.MessageType.ParamMessage
                sMsgElemName = "Param"
        End Select
        '
        Dim xeMsg As XmlElement
        xeMsg = m_xdLog.CreateElement(sMsgElemName)
        xeMsg.SetAttribute("Time", DateTime.Now.ToString("s", CultureInfo.CurrentCulture))
        xeMsg.SetAttribute("ID", messageId)
        xeMsg.InnerText = message
        If xmlIdentification IsNot Nothing Then
            ' ImportNode deep-copies the element into this document. An element owned by another
            ' XmlDocument cannot be appended here directly.
            xeMsg.AppendChild(xeMsg.OwnerDocument.ImportNode(xmlIdentification, True))
        End If
        If objectIndentification IsNot Nothing Then
            Dim xeObj As XmlElement
            xeObj = xeMsg.OwnerDocument.CreateElement("Object")
            xeObj.SetAttribute("Class", objectClass)
            '
            Dim enIds As IDictionaryEnumerator
            Dim enId As DictionaryEntry
            enIds = objectIndentification.GetEnumerator
            '
            Dim xeIdItem As XmlElement
            ' Each dictionary entry becomes an Attrib child with Name and Value taken from
            ' ToString, in the dictionary's enumeration order.
            While enIds.MoveNext
                enId = CType(enIds.Current, DictionaryEntry)
                '
                xeIdItem = xeMsg.OwnerDocument.CreateElement("Attrib")
                xeIdItem.SetAttribute("Name", enId.Key.ToString())
                xeIdItem.SetAttribute("Value", enId.Value.ToString())
                '
                xeObj.AppendChild(xeIdItem)
            End While
            xeMsg.AppendChild(xeObj)
        End If
        m_xeCur.AppendChild(xeMsg)
    End Sub
    '-----------------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String) Implements ILogWriter.Write
        ' nodeId is ignored, so the entry goes into the current section rather than a section
        ' found by name.
        WriteRaw(messageType, messageId, message)
    End Sub
    '-----------------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal objectClass As String, ByVal objectIdentification As System.Collections.IDictionary) _
                        Implements ILogWriter.Write
        WriteRaw(messageType, messageId, message, objectClass, objectIdentification)
    End Sub
    '-----------------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal xmlIdentification As XmlElement) Implements ILogWriter.Write
        WriteRaw(messageType, messageId, message, , , xmlIdentification)
    End Sub
    '-----------------------------------------------------------------
    Public Sub Save(ByVal fileName As String) Implements ILogWriter.Save
        ' A Nothing or empty name saves nothing.
        If (fileName Is Nothing) Or (fileName = String.Empty) Then Exit Sub
        m_xdLog.Save(fileName)
    End Sub
    '-----------------------------------------------------------------
    Public Sub Save() Implements ILogWriter.Save

    End Sub
End Class

End Namespace
