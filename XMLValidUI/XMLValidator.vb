Option Strict On
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO

Namespace Global.Torvirio.Xml

    ''' <summary>
    ''' Validates an XML file against an XSD for a given target namespace; every validation
    ''' message is written to the console.
    ''' </summary>
    Public NotInheritable Class XMLValidator

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the XML file is well formed and has no schema error.
        ''' </summary>
        Public Shared Function ValidateXml(ByVal xmlFile As String, ByVal xsdFile As String, _
                                           ByVal targetNamespace As String) As Boolean
            Dim isValid As Boolean = True
            Dim settings As XmlReaderSettings = New XmlReaderSettings()
            settings.ValidationType = ValidationType.Schema
            settings.ValidationFlags = settings.ValidationFlags Or XmlSchemaValidationFlags.ReportValidationWarnings
            AddHandler settings.ValidationEventHandler, _
                Sub(sender As Object, e As ValidationEventArgs)
                    If e.Severity = XmlSeverityType.Error Then
                        isValid = False
                        Console.WriteLine("Error: {0} (line {1}, position {2})", e.Message, e.Exception.LineNumber, e.Exception.LinePosition)
                    Else
                        Console.WriteLine("Warning: {0}", e.Message)
                    End If
                End Sub
            Try
                settings.Schemas.Add(targetNamespace, xsdFile)
                Using reader As XmlReader = XmlReader.Create(xmlFile, settings)
                    While reader.Read()
                    End While
                End Using
            Catch ex As XmlException
                Console.WriteLine("Error: " & ex.Message)
                Return False
            Catch ex As XmlSchemaException
                Console.WriteLine("Error: " & ex.Message)
                Return False
            End Try
            Return isValid
        End Function

        ''' <summary>
        ''' The targetNamespace of the schema file, or an empty string when there is no such file
        ''' or it declares none.
        ''' </summary>
        Public Shared Function GetTargetNamespace(ByVal xsdFile As String) As String
            If Not File.Exists(xsdFile) Then
                Return ""
            End If
            Dim xsd As XmlDocument = New XmlDocument()
            xsd.Load(xsdFile)
            Return xsd.DocumentElement.GetAttribute("targetNamespace")
        End Function

    End Class

End Namespace
