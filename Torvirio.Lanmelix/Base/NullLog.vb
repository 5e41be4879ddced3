Imports System.Xml

Namespace Base

''' <summary>
''' Results in objects conforming to the <see cref="ILogWriter"/> interface.
''' </summary>
''' <remarks>Does nothing with logged information.
''' It is an implementation of the NULL-object pattern.</remarks>
Public Class NullLog
    Implements ILogWriter

    ''' <summary>
    ''' The Write overloads ignore every argument, including Nothing ones, so this log can stand in
    ''' wherever an ILogWriter is required.
    ''' </summary>
    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String) _
                        Implements ILogWriter.Write

    End Sub

    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal objectClass As String, ByVal objectIdentification As System.Collections.IDictionary) _
                    Implements ILogWriter.Write

    End Sub

    Public Sub Write(ByVal nodeId As String, ByVal messageType As ILogWriter.MessageType, _
                ByVal messageId As String, ByVal message As String, _
                ByVal xmlIdentification As XmlElement) Implements ILogWriter.Write

    End Sub

    Public Sub SelectSection(ByVal nodeId As String, ByVal message As String) _
            Implements ILogWriter.SelectSection

    End Sub

    ''' <summary>
    ''' Returning Nothing lets a CombinedLog that holds this log take its current section from
    ''' another member.
    ''' </summary>
    Public ReadOnly Property CurrentSection() As XmlElement Implements ILogWriter.CurrentSection
        Get
            Return Nothing
        End Get
    End Property

    Public Sub NewSection(ByVal nodeId As String, ByVal message As String) _
            Implements ILogWriter.NewSection

    End Sub

    Public Sub NewConfig(ByVal nodeId As String, ByVal type As System.Type) _
            Implements ILogWriter.NewConfig

    End Sub

    ''' <summary>
    ''' Neither Save overload writes anything, whatever file name is given.
    ''' </summary>
    Public Sub Save() Implements ILogWriter.Save

    End Sub

    Public Sub Save(ByVal fileName As String) Implements ILogWriter.Save

    End Sub
End Class

End Namespace
