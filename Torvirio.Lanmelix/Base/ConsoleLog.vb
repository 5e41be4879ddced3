Imports System.Xml
Imports System.Globalization

Namespace Base

Public Class ConsoleLog
    Implements ILogWriter

    ''' <summary>
    ''' Prints only the message text. nodeId, messageType and messageId are not shown.
    ''' </summary>
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String) Implements ILogWriter.Write
        Console.WriteLine(message)
    End Sub
    '----------------------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal objectClass As String, ByVal objectIdentification As System.Collections.IDictionary) _
                    Implements ILogWriter.Write
        ' Joins the dictionary entries in enumeration order into one string and prints it through
        ' the plain Write.
        Dim enId As DictionaryEntry
        Dim ids As String = ""
        ' objectIdentification must not be Nothing, because GetEnumerator is called on it
        ' directly.
        Dim enIds As IDictionaryEnumerator = objectIdentification.GetEnumerator()
        While enIds.MoveNext
            enId = CType(enIds.Current, DictionaryEntry)
            '
            If ids <> "" Then ids &= ", "
            '
            ids &= String.Format(CultureInfo.CurrentCulture, "{0}: '{1}'", _
                                          enId.Key.ToString, enId.Value.ToString)
        End While
        ' Example: message "Saved", class "Cfg", entry Id=7 prints "Saved (class - 'Cfg';
        ' attributes - Id: '7')".
        Write(nodeId, messageType, messageId, String.Format(CultureInfo.CurrentCulture, _
                          "{0} (class - '{1}'; attributes - {2})", message, objectClass, ids))
    End Sub
    '----------------------------------------------------------------------
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal xmlIdentification As XmlElement) Implements ILogWriter.Write
        ' Only the element's text content is printed, in parentheses after the message. Its tags
        ' and attributes are lost.
        Write(nodeId, messageType, messageId, message & " (" & xmlIdentification.InnerText & ")")
    End Sub
    '----------------------------------------------------------------------
    Public Sub SelectSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.SelectSection
        '
    End Sub
    '----------------------------------------------------------------------
    Public ReadOnly Property CurrentSection() As XmlElement Implements ILogWriter.CurrentSection
        Get
            ' There is no section state, so a CombinedLog looks to its other logs for the current
            ' section.
            Return Nothing
        End Get
    End Property
    '----------------------------------------------------------------------
    Public Sub NewSection(ByVal nodeId As String, ByVal message As String) Implements ILogWriter.NewSection
        ' Prints a line of 40 '=' characters and then the message. nodeId is not printed.
        Console.WriteLine("".PadRight(40, "="c))
        Console.WriteLine("Node: {0}", message)
    End Sub
    '----------------------------------------------------------------------
    Public Sub NewConfig(ByVal nodeId As String, ByVal type As System.Type) Implements ILogWriter.NewConfig
        '
    End Sub
    '----------------------------------------------------------------------
    Public Sub Save() Implements ILogWriter.Save
        '
    End Sub
    '----------------------------------------------------------------------
    Public Sub Save(ByVal fileName As String) Implements ILogWriter.Save
        '
    End Sub
    '----------------------------------------------------------------------
End Class

End Namespace
