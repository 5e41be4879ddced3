Imports System.IO
Imports System.Xml
Imports Torvirio.Lanmelix.Base

''' <summary>
''' The pipeline's command line, in the style of tdxmstatgen:
''' <c>Lanmelix &lt;config.xml&gt; /inp:&lt;input&gt; [/out:&lt;output&gt;] [/log:&lt;log&gt;] [/batch]</c>.
''' Only these switch names are switches, so an absolute path such as /tmp/x.xml is the
''' configuration. Names resolve against the current directory; output and log default to
''' result.xml and log.xml in the input file's folder. Without /batch the run is interactive.
''' </summary>
Public Class StartingArguments

    ''' <summary>
    ''' The format of an input file, told by its root's namespace. Only FI2 files are split.
    ''' </summary>
    Public Enum XmlVersion
        FI2002
        FI2Version122
        Other
    End Enum

    Public Const Usage As String = "Usage: Lanmelix <config.xml> /inp:<input> [/out:<output>] [/log:<log>] [/batch]"

    Private m_sConfigFile As String
    Private m_sInputFile As String
    Private m_sOutputFile As String
    Private m_sLogFile As String
    Private m_fBatch As Boolean
    Private m_sCurrentDirectory As String

    ''' <summary>
    ''' An empty or Nothing output or log takes its default.
    ''' </summary>
    Public Sub New(ByVal configFile As String, ByVal inputFile As String, ByVal outputFile As String, _
                   ByVal logFile As String, ByVal batch As Boolean)
        m_sCurrentDirectory = Directory.GetCurrentDirectory()
        m_sConfigFile = Path.GetFullPath(configFile)
        m_sInputFile = Path.GetFullPath(inputFile)
        If String.IsNullOrEmpty(outputFile) Then outputFile = Path.Combine(Path.GetDirectoryName(m_sInputFile), "result.xml")
        If String.IsNullOrEmpty(logFile) Then logFile = Path.Combine(Path.GetDirectoryName(m_sInputFile), "log.xml")
        m_sOutputFile = Path.GetFullPath(outputFile)
        m_sLogFile = Path.GetFullPath(logFile)
        m_fBatch = batch
    End Sub

    ''' <summary>
    ''' Throws ArgumentException for an unknown, repeated or missing argument.
    ''' </summary>
    Public Shared Function Parse(ByVal args() As String) As StartingArguments
        Dim htArgs As New Hashtable
        For Each sArg As String In args
            Dim iColon As Integer = sArg.IndexOf(":"c)
            Dim sKey As String = LCase(If(iColon < 0, sArg, sArg.Substring(0, iColon)))
            Dim sValue As String = sArg.Substring(iColon + 1)
            Select Case sKey
                Case "/inp", "/out", "/log", "/batch"
                Case Else
                    sKey = "config"
                    sValue = sArg
            End Select
            If htArgs.Contains(sKey) Then Throw New ArgumentException("Unknown or repeated argument: " & sArg)
            htArgs.Add(sKey, sValue)
        Next
        If Not htArgs.Contains("config") OrElse Not htArgs.Contains("/inp") Then
            Throw New ArgumentException("The configuration and the input file (/inp:) are required.")
        End If
        Return New StartingArguments(CStr(htArgs("config")), CStr(htArgs("/inp")), CStr(htArgs("/out")), _
                                     CStr(htArgs("/log")), htArgs.Contains("/batch"))
    End Function

    ''' <summary>
    ''' The same run for another input, output and log (one part of a split input).
    ''' </summary>
    Public Function ForPart(ByVal inputFile As String, ByVal outputFile As String, ByVal logFile As String) As StartingArguments
        Return New StartingArguments(m_sConfigFile, inputFile, outputFile, logFile, m_fBatch)
    End Function

    Public Shared Function GetXmlVersion(ByVal document As XmlDocument) As XmlVersion
        Dim xeRoot As XmlElement = document.DocumentElement
        If xeRoot.NamespaceURI = Misc.NamespaceFI2ByggInfo AndAlso xeRoot.LocalName = "FI2002" Then Return XmlVersion.FI2002
        If xeRoot.NamespaceURI = Misc.NamespaceFI2Version122 AndAlso xeRoot.LocalName = "fi2propertymessage" Then Return XmlVersion.FI2Version122
        Return XmlVersion.Other
    End Function

    Public ReadOnly Property ConfigFile() As String
        Get
            Return m_sConfigFile
        End Get
    End Property

    Public ReadOnly Property InputFile() As String
        Get
            Return m_sInputFile
        End Get
    End Property

    Public ReadOnly Property OutputFile() As String
        Get
            Return m_sOutputFile
        End Get
    End Property

    Public ReadOnly Property LogFile() As String
        Get
            Return m_sLogFile
        End Get
    End Property

    Public ReadOnly Property IsBatch() As Boolean
        Get
            Return m_fBatch
        End Get
    End Property

    Public ReadOnly Property CurrentDirectory() As String
        Get
            Return m_sCurrentDirectory
        End Get
    End Property
End Class
