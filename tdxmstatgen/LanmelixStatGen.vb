' Turns the XML files that a LANMELIX run writes into statistics and into reports of added and
' deleted objects, saved as XML, HTML or CSV. Main takes an optional configuration path first,
' then GetAttribs parses the /xxx options into one Hashtable of keyed paths.
' CheckAndSetAllParameters checks that table, makes each path absolute, fills in default output
' names and drops inputs that no requested output needs. That table is the shared state every
' later step reads. The configuration is loaded only when given and supplies the class list for
' reports. Statistics and reports are generated next, and SaveOutput writes each requested output,
' using an XSL transform for HTML and CSV.
Imports System.Xml
Imports System.Text
Imports System.IO
Imports Torvirio.Lanmelix.Statistics
Imports Torvirio.Lanmelix.Base

Module LanmelixStatGen

    ''' <summary>
    ''' Prints the banner, one message for the given code and then the full usage text. Codes 1 to 8
    ''' each have a message. Any other code prints only the banner and usage. Callers print this and
    ''' then return False or 1, so one error ends the run.
    ''' </summary>
    Private Sub ErrorInfo(ByVal iError As Integer)
        Console.WriteLine("==========================================================")
        Console.WriteLine("LANMELIX Statistics Generator")
        Console.WriteLine("==========================================================" & vbNewLine)
        Select Case iError
            Case 1
                Console.WriteLine("Error: Not enough arguments" & vbNewLine)
            Case 2
                Console.WriteLine("Error: Bad argument" & vbNewLine)
            Case 3
                Console.WriteLine("Error: Input directory does not exist" & vbNewLine)
            Case 4
                Console.WriteLine("Error: Input file does not exist" & vbNewLine)
            Case 5
                Console.WriteLine("Error: You must specified input file or directory" & vbNewLine)
            Case 6
                Console.WriteLine("Error: Wrong extension of output file" & vbNewLine)
            Case 7
                Console.WriteLine("Error: You must specified XMLConf file" & vbNewLine)
            Case 8
                Console.WriteLine("Error: Output directory does not exist" & vbNewLine)
        End Select
        Console.WriteLine("Usage: tdxmstatgen [<XMLConf_File>] [Options]" & vbNewLine)
        Console.WriteLine("<XMLConf_File> - optional, path of LANMELIX configuration file, needed when You wnat to generate reports" & _
                vbNewLine)
        Console.WriteLine("Options:" & vbNewLine)
        Console.WriteLine(vbTab & "/inp - input directory" & vbNewLine)
        Console.WriteLine(vbTab & "/inr - input file for reports" & vbNewLine)
        Console.WriteLine(vbTab & "/ins - input file for statistics" & vbNewLine)
        Console.WriteLine(vbTab & "/out - output directory" & vbNewLine)
        Console.WriteLine(vbTab & "/osx - output XML file for statistics" & vbNewLine)
        Console.WriteLine(vbTab & "/osh - output HTML file for statistics" & vbNewLine)
        Console.WriteLine(vbTab & "/oax - output XML file for added objects" & vbNewLine)
        Console.WriteLine(vbTab & "/oah - output HTML file for added objects" & vbNewLine)
        Console.WriteLine(vbTab & "/oac - output CSV file for added objects" & vbNewLine)
        Console.WriteLine(vbTab & "/odx - output XML file for deleted objects" & vbNewLine)
        Console.WriteLine(vbTab & "/odh - output HTML file for deleted objects" & vbNewLine)
        Console.WriteLine(vbTab & "/odc - output CSV file for deleted objects" & vbNewLine)
        Console.WriteLine(vbNewLine)
        Console.WriteLine("Examples: " & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inp:../LANMELIXOutput" & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inr:../LANMELIXOutput/result.xml /ins:../LANMELIXOutput/log.xml" & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inr:../LANMELIXOutput/result.xml" & vbNewLine)
        Console.WriteLine("tdxmstatgen /ins:../LANMELIXOutput/log.xml" & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inr:../LANMELIXOutput/result.xml /out:../LANMELIXOutput/reports" & _
            vbNewLine)
        Console.WriteLine("tdxmstatgen /ins:../LANMELIXOutput/log.xml /out:../LANMELIXOutput/reports" & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inp:../LANMELIXOutput /out:../LANMELIXOutput/reports" & vbNewLine)
        Console.WriteLine("tdxmstatgen /inp:../LANMELIXOutput /osh:../LANMELIXOutput/ss.html /osx:../LANMELIXOutput/ss.xml" & vbNewLine)
        Console.WriteLine("tdxmstatgen ..\TDXMXMLConf.xml /inp:../LANMELIXOutput /osx /oah /odx" & vbNewLine)
    End Sub

    ''' <summary>
    ''' Echoes every input and output path present in the table. It is called after
    ''' CheckAndSetAllParameters, so it shows the final absolute paths and defaults. Input and
    ''' Output are not echoed, and Input has already been removed by then.
    ''' </summary>
    Private Sub StartingInfos(ByVal ht As Hashtable)
        Console.WriteLine("==========================================================")
        Console.WriteLine("LANMELIX Statistics Generator")
        Console.WriteLine("==========================================================" & vbNewLine)

        If ht.Contains("StatisticsInput") Then
            Console.WriteLine("Statistics Input: " & ht.Item("StatisticsInput") & vbNewLine)
        End If
        If ht.Contains("ReportInput") Then
            Console.WriteLine("Report Input: " & ht.Item("ReportInput") & vbNewLine)
        End If
        If ht.Contains("StatisticsXMLOutput") Then
            Console.WriteLine("Statistics XML Output: " & ht.Item("StatisticsXMLOutput") & vbNewLine)
        End If
        If ht.Contains("StatisticsHTMLOutput") Then
            Console.WriteLine("Statistics HTML Output: " & ht.Item("StatisticsHTMLOutput") & vbNewLine)
        End If
        If ht.Contains("AddedObjXMLOutput") Then
            Console.WriteLine("Added Objects XML Output: " & ht.Item("AddedObjXMLOutput") & vbNewLine)
        End If
        If ht.Contains("AddedObjHTMLOutput") Then
            Console.WriteLine("Added Objects HTML Output: " & ht.Item("AddedObjHTMLOutput") & vbNewLine)
        End If
        If ht.Contains("AddedObjCSVOutput") Then
            Console.WriteLine("Added Objects CSV Output: " & ht.Item("AddedObjCSVOutput") & vbNewLine)
        End If
        If ht.Contains("DeletedObjXMLOutput") Then
            Console.WriteLine("Deleted Objects XML Output: " & ht.Item("DeletedObjXMLOutput") & vbNewLine)
        End If
        If ht.Contains("DeletedObjHTMLOutput") Then
            Console.WriteLine("Deleted Objects HTML Output: " & ht.Item("DeletedObjHTMLOutput") & vbNewLine)
        End If
        If ht.Contains("DeletedObjCSVOutput") Then
            Console.WriteLine("Deleted Objects CSV Output: " & ht.Item("DeletedObjCSVOutput") & vbNewLine)
        End If
        Console.WriteLine("==========================================================")
        Console.WriteLine("Start: " & Format(DateTime.Now, "G") & vbNewLine)
        Console.WriteLine("Proceeding..." & vbNewLine)
    End Sub

    ''' <summary>
    ''' Setting XmlResolver to Nothing stops the load from fetching external resources such as DTDs.
    ''' The loaded log document and the stylesheet name are handed to
    ''' StatisticsGenerator.GenerateStat, and its result is cast to XmlDocument.
    ''' </summary>
    Private Function GenerateStatistics(ByVal sInputName As String) As XmlDocument
        Dim xdStatInput As XmlDocument = New XmlDocument
        xdStatInput.XmlResolver = Nothing
        xdStatInput.Load(sInputName)

        If xdStatInput Is Nothing Then Return Nothing
        Return CType(StatisticsGenerator.GenerateStat(xdStatInput, "LanmelixStatistics.xsl"), XmlDocument)
    End Function

    ''' <summary>
    ''' Works like GenerateStatistics but uses the reports stylesheet and also passes the class info
    ''' collection. Main calls it only when ReportInput survived validation, which requires a
    ''' configuration, so ci has been set by then.
    ''' </summary>
    Public Function GenerateReports(ByVal sInputName As String, ByVal ci As ClassInfoCollection) As XmlDocument
        Dim xdReportInput As XmlDocument = New XmlDocument
        xdReportInput.XmlResolver = Nothing
        xdReportInput.Load(sInputName)

        If xdReportInput Is Nothing Then Return Nothing
        Return CType(StatisticsGenerator.GenerateStat(xdReportInput, "LanmelixReports.xsl", ci), XmlDocument)
    End Function

    ''' <summary>
    ''' The document is wrapped through an XmlNodeReader into an XPathDocument, which is what the
    ''' transform reads. The stylesheet file is taken from the directory of the assembly that
    ''' contains Misc. The transform writes into a StringBuilder, and that text is parsed again as
    ''' XML before it is saved. The HTML stylesheet must therefore produce well-formed XML, or
    ''' LoadXml throws into Main's Try.
    ''' </summary>
    Private Sub GenerateHTML(ByVal xd As XmlDocument, ByVal sXSL As String, ByVal sOutputName As String)

        Dim xt_Output As New Xml.XmlDocument
        Dim xnrInput As XmlNodeReader = New XmlNodeReader(xd)
        Dim xpdInput As XPath.XPathDocument = New XPath.XPathDocument(xnrInput)
        Dim sbHTMLOutput As New StringBuilder
        Dim xwHTMLOutput As XmlWriter = xmlwriter.Create(sbHTMLOutput)
        Dim xtRep As Xsl.XslCompiledTransform = Misc.SafeLoadXsl(sXSL)
        xtRep.Load(Io.Path.Combine(IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), sXSL))
        xtRep.Transform(xpdInput, xwHTMLOutput)
        xt_Output.LoadXml(sbHTMLOutput.ToString)
        xt_Output.Save(System.IO.Path.GetFullPath(sOutputName))
    End Sub

    ''' <summary>
    ''' Unlike GenerateHTML, this writes straight to the target file. The writer settings are cloned
    ''' from the stylesheet's own output settings, so its declared output method applies. Only the
    ''' encoding is replaced, with UTF-16. Close flushes the writer and releases the file.
    ''' </summary>
    Private Sub GenerateCSV(ByVal xd As XmlDocument, ByVal sXSL As String, ByVal sOutputName As String)
        Dim xwsCSVSettings As XmlWriterSettings = New XmlWriterSettings()
        Dim xnrInput As XmlNodeReader = New XmlNodeReader(xd)
        Dim xpdInput As XPath.XPathDocument = New XPath.XPathDocument(xnrInput)
        Dim xtStat As Xsl.XslCompiledTransform = Misc.SafeLoadXsl(sXSL)
        xtStat.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Misc).Assembly.Location), sXSL))
        Dim xwCSVOutput As XmlWriter
        ' The XmlWriterSettings created above are replaced here by the stylesheet's settings, so
        ' only this clone is used.
        xwsCSVSettings = xtStat.OutputSettings.Clone()
        xwsCSVSettings.Encoding = System.Text.UnicodeEncoding.Unicode
        xwCSVOutput = xmlwriter.Create(System.IO.Path.GetFullPath(sOutputName), xwsCSVSettings)
        xtStat.Transform(xpdInput, xwCSVOutput)
        xwCSVOutput.Close()
    End Sub

    ''' <summary>
    ''' Type 1 needs ".xml", 2 needs ".html" and 3 needs ".csv" at the end of the path, and any
    ''' other type fails. For example, with type 2 "C:\r\a.htm" fails because its last five
    ''' characters are "a.htm".
    ''' </summary>
    Private Function CheckOutputFile(ByVal iOutputType As Integer, ByVal sOutputFile As String) As Boolean

        Select Case iOutputType
            Case 1
                If Right(sOutputFile, 4) = ".xml" Then Return True Else Return False
            Case 2
                If Right(sOutputFile, 5) = ".html" Then Return True Else Return False
            Case 3
                If Right(sOutputFile, 4) = ".csv" Then Return True Else Return False
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Fills htFiles from the options, starting after the configuration path if there is one. An
    ''' unknown prefix prints error 2 and returns False. Giving the same option twice makes
    ''' Hashtable.Add throw ArgumentException. That exception is caught below, its message is
    ''' printed and the function returns False.
    ''' </summary>
    Private Function GetAttribs(ByRef htFiles As Hashtable, ByVal sCmdArgs() As String, ByVal iStartIndex As Integer) As Boolean
        Dim i As Integer
        Dim sVal As String
        Dim appexp As ArgumentException

        Try
            For i = iStartIndex To sCmdArgs.Length - 1
                ' Each option is a four-character name, one separator and the value, so the value
                ' starts at character 6: "/inp:../LANMELIXOutput" gives "../LANMELIXOutput". A bare "/osx"
                ' gives "", which CheckOutputFiles later replaces with a default file name. Only
                ' the first four characters are matched, ignoring case.
                sVal = Mid(sCmdArgs(i), 6)
                Select Case LCase(Left(sCmdArgs(i), 4))
                    Case "/inp"
                        htFiles.Add("Input", sVal)
                    Case "/inr"
                        htFiles.Add("ReportInput", sVal)
                    Case "/ins"
                        htFiles.Add("StatisticsInput", sVal)
                    Case "/out"
                        htFiles.Add("Output", sVal)
                    Case "/osx"
                        htFiles.Add("StatisticsXMLOutput", sVal)
                    Case "/osh"
                        htFiles.Add("StatisticsHTMLOutput", sVal)
                    Case "/oax"
                        htFiles.Add("AddedObjXMLOutput", sVal)
                    Case "/oah"
                        htFiles.Add("AddedObjHTMLOutput", sVal)
                    Case "/oac"
                        htFiles.Add("AddedObjCSVOutput", sVal)
                    Case "/odx"
                        htFiles.Add("DeletedObjXMLOutput", sVal)
                    Case "/odh"
                        htFiles.Add("DeletedObjHTMLOutput", sVal)
                    Case "/odc"
                        htFiles.Add("DeletedObjCSVOutput", sVal)
                    Case Else
                        ErrorInfo(2)
                        Return False
                End Select
            Next i
        Catch appexp
            Console.WriteLine("Error: " & appexp.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The order matters. CheckInputFilesAndDirs makes Output absolute and creates ReportAddedInput
    ''' and ReportDeletedInput, which the three CheckOutputFiles calls use as their group inputs.
    ''' CheckForXMLConf comes last so it judges the final set of report outputs. The statistics
    ''' group passes no CSV key, so its CSV entries fall to the parameter's default key "NULL",
    ''' which SaveOutput never reads.
    ''' </summary>
    Private Function CheckAndSetAllParameters(ByRef htFiles As Hashtable, ByVal fIsXMLConf As Boolean) As Boolean
        If Not CheckInputFilesAndDirs(htFiles) Then Return False

        If Not CheckOutputFiles(htFiles, "StatisticsInput", "StatisticsXMLOutput", _
                                "StatisticsHTMLOutput", "statistics") Then Return False

        If Not CheckOutputFiles(htFiles, "ReportAddedInput", "AddedObjXMLOutput", _
                                            "AddedObjHTMLOutput", "addedobjects", "AddedObjCSVOutput") Then Return False

        If Not CheckOutputFiles(htFiles, "ReportDeletedInput", "DeletedObjXMLOutput", _
                                            "DeletedObjHTMLOutput", "deletedobjects", "DeletedObjCSVOutput") Then Return False

        If Not CheckForXMLConf(htFiles, fIsXMLConf) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' With no report output requested, ReportInput is removed so Main skips report generation.
    ''' With report outputs, a ReportInput demands a configuration file (error 7). The Hashtable is
    ''' passed ByVal, but it is a reference type, so the removal is seen by the caller.
    ''' </summary>
    Private Function CheckForXMLConf(ByVal ht As Hashtable, ByVal fIsXMLConf As Boolean) As Boolean
        If Not (ht.Contains("AddedObjXMLOutput") OrElse _
                ht.Contains("AddedObjHTMLOutput") OrElse _
                ht.Contains("DeletedObjXMLOutput") OrElse _
                ht.Contains("DeletedObjHTMLOutput") OrElse _
                ht.Contains("AddedObjCSVOutput") OrElse _
                ht.Contains("DeletedObjCSVOutput")) Then
            If ht.Contains("ReportInput") Then ht.Remove("ReportInput")
        Else
            If ht.Contains("ReportInput") = True And fIsXMLConf = False Then
                ErrorInfo(7)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills in and checks the XML, HTML and CSV output paths of one group (statistics, added or
    ''' deleted objects). Outputs are only allowed when the group's input key exists (error 5). A
    ''' given path is made absolute and must end in the matching extension (error 6). An empty one
    ''' becomes sDefaultOutName plus the extension, placed in the /out directory or else beside the
    ''' input file. If the group names no output, all three defaults are added. Example:
    ''' "/inp:../LANMELIXOutput /osx" gives StatisticsXMLOutput = full path of ../LANMELIXOutput plus
    ''' "\statistics.xml".
    ''' </summary>
    Private Function CheckOutputFiles(ByRef ht As Hashtable, _
                                      ByVal sInput As String, _
                                      ByVal sXMLOutput As String, _
                                      ByVal sHTMLOutput As String, _
                                      ByVal sDefaultOutName As String, _
                                      Optional ByVal sCSVOutput As String = "NULL") As Boolean
        Dim s As String
        ' An output of a group whose input key is absent is an error. For example, "/oax" without
        ' /inp or /inr gives no ReportAddedInput and stops with error 5.
        If Not ht.Contains(sInput) Then
            If ht.Contains(sXMLOutput) = True Or ht.Contains(sHTMLOutput) = True OrElse ht.Contains(sCSVOutput) = True Then
                ErrorInfo(5)
                Return False
            End If
        End If

        ' When the user named at least one output of this group, only those are filled in or
        ' checked, and the other formats of the group are not added.
        If ht.Contains(sXMLOutput) = True Or ht.Contains(sHTMLOutput) = True OrElse ht.Contains(sCSVOutput) = True Then
            If ht.Contains(sXMLOutput) = True AndAlso ht.Item(sXMLOutput) <> "" Then
                s = System.IO.Path.GetFullPath(ht.Item(sXMLOutput))
                If Not CheckOutputFile(1, s) Then
                    ErrorInfo(6)
                    Return False
                End If
                ht.Remove(sXMLOutput)
                ht.Add(sXMLOutput, s)
            ElseIf ht.Contains(sXMLOutput) = True AndAlso ht.Item(sXMLOutput) = "" Then
                ht.Remove(sXMLOutput)
                If ht.Contains("Output") Then
                    ht.Add(sXMLOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".xml"))
                ElseIf ht.Contains(sInput) Then
                    ht.Add(sXMLOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".xml"))
                End If
            End If

            If ht.Contains(sHTMLOutput) = True AndAlso ht.Item(sHTMLOutput) <> "" Then
                s = System.IO.Path.GetFullPath(ht.Item(sHTMLOutput))
                If Not CheckOutputFile(2, s) Then
                    ErrorInfo(6)
                    Return False
                End If
                ht.Remove(sHTMLOutput)
                ht.Add(sHTMLOutput, s)
            ElseIf ht.Contains(sHTMLOutput) = True AndAlso ht.Item(sHTMLOutput) = "" Then
                ht.Remove(sHTMLOutput)
                If ht.Contains("Output") Then
                    ht.Add(sHTMLOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".html"))
                ElseIf ht.Contains(sInput) Then
                    ht.Add(sHTMLOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".html"))
                End If
            End If

            If ht.Contains(sCSVOutput) = True AndAlso ht.Item(sCSVOutput) <> "" Then
                s = System.IO.Path.GetFullPath(ht.Item(sCSVOutput))
                If Not CheckOutputFile(3, s) Then
                    ErrorInfo(6)
                    Return False
                End If
                ht.Remove(sCSVOutput)
                ht.Add(sCSVOutput, s)
            ElseIf ht.Contains(sCSVOutput) = True AndAlso ht.Item(sCSVOutput) = "" Then
                ht.Remove(sCSVOutput)
                If ht.Contains("Output") Then
                    ht.Add(sCSVOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".csv"))
                ElseIf ht.Contains(sInput) Then
                    ht.Add(sCSVOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".csv"))
                End If
            End If
            Return True
        End If
        ' With nothing named and an /out directory, all three defaults go there. The test below
        ' then finds the keys present and skips the defaults beside the input file.
        If ht.Contains("Output") AndAlso ht.Contains(sInput) Then
            ht.Add(sXMLOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".xml"))
            ht.Add(sHTMLOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".html"))
            ht.Add(sCSVOutput, Path.Combine(ht.Item("Output"), sDefaultOutName & ".csv"))
        End If
        ' This is the fallback when nothing was named and there is no /out. For example,
        ' StatisticsInput "C:\run\log.xml" gives "C:\run\statistics.xml", ".html" and ".csv".
        If ht.Contains(sInput) AndAlso Not ht.Contains(sXMLOutput) AndAlso _
                        Not ht.Contains(sHTMLOutput) AndAlso _
                        Not ht.Contains(sCSVOutput) Then

            ht.Add(sXMLOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".xml"))
            ht.Add(sHTMLOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".html"))
            ht.Add(sCSVOutput, Path.Combine(Path.GetDirectoryName(ht.Item(sInput)), sDefaultOutName & ".csv"))
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks and normalises the input and output locations, then decides which inputs are still
    ''' needed. An /inp directory must exist (error 3). Any of its result.xml and log.xml not given
    ''' by /inr or /ins are taken from it, and both must exist (error 4) even if only one kind of
    ''' output is wanted. With no /inp, /inr or /ins the result is error 5.
    ''' </summary>
    Private Function CheckInputFilesAndDirs(ByRef htFiles As Hashtable) As Boolean
        Dim s As String
        If htFiles.Contains("Input") Then
            If Not Directory.Exists(System.IO.Path.GetFullPath(htFiles.Item("Input"))) Then
                ErrorInfo(3)
                Return False
            End If

            s = System.IO.Path.GetFullPath(htFiles.Item("Input"))
            htFiles.Remove("Input")
            htFiles.Add("Input", s)

            If Not htFiles.Contains("ReportInput") Then
                If Not File.Exists(Path.Combine(htFiles.Item("Input"), "result.xml")) Then
                    ErrorInfo(4)
                    Return False
                End If
                htFiles.Add("ReportInput", Path.Combine(htFiles.Item("Input"), "result.xml"))
            End If

            If Not htFiles.Contains("StatisticsInput") Then
                If Not File.Exists(Path.Combine(htFiles.Item("Input"), "log.xml")) Then
                    ErrorInfo(4)
                    Return False
                End If
                htFiles.Add("StatisticsInput", Path.Combine(htFiles.Item("Input"), "log.xml"))
            End If
            ' Input has served only to derive the two file paths and is removed. Later steps
            ' therefore read only ReportInput, StatisticsInput and Output.
            htFiles.Remove("Input")
        ElseIf Not htFiles.Contains("StatisticsInput") AndAlso _
                        Not htFiles.Contains("ReportInput") Then
            ErrorInfo(5)
            Return False
        End If

        ' Each given input file must exist (error 4) and is stored again as an absolute path,
        ' which later default output names are built from.
        If htFiles.Contains("StatisticsInput") Then
            If Not File.Exists(System.IO.Path.GetFullPath(htFiles.Item("StatisticsInput"))) Then
                ErrorInfo(4)
                Return False
            End If
            s = System.IO.Path.GetFullPath(htFiles.Item("StatisticsInput"))
            htFiles.Remove("StatisticsInput")
            htFiles.Add("StatisticsInput", s)
        End If

        If htFiles.Contains("ReportInput") Then
            If Not File.Exists(System.IO.Path.GetFullPath(htFiles.Item("ReportInput"))) Then
                ErrorInfo(4)
                Return False
            End If
            s = System.IO.Path.GetFullPath(htFiles.Item("ReportInput"))
            htFiles.Remove("ReportInput")
            htFiles.Add("ReportInput", s)
        End If

        ' The /out directory must already exist (error 8). It is never created here.
        If htFiles.Contains("Output") Then
            If Not Directory.Exists(System.IO.Path.GetFullPath(htFiles.Item("Output"))) Then
                ErrorInfo(8)
                Return False
            End If
            s = System.IO.Path.GetFullPath(htFiles.Item("Output"))
            htFiles.Remove("Output")
            htFiles.Add("Output", s)
        End If

        ' When the user named outputs of only one kind, the other kind's input is dropped. That
        ' input is then neither processed nor given default outputs. For example, "/inp:dir /osh"
        ' keeps only StatisticsInput, and "/inp:dir /oax" keeps only ReportInput. An explicitly
        ' given /inr is dropped the same way. With outputs of both kinds, or none at all, both
        ' inputs stay.
        If htFiles.Contains("StatisticsXMLOutput") OrElse _
                        htFiles.Contains("StatisticsHTMLOutput") OrElse _
                        htFiles.Contains("AddedObjXMLOutput") OrElse _
                        htFiles.Contains("AddedObjHTMLOutput") OrElse _
                        htFiles.Contains("AddedObjCSVOutput") OrElse _
                        htFiles.Contains("DeletedObjXMLOutput") OrElse _
                        htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                        htFiles.Contains("DeletedObjCSVOutput") Then
            If (htFiles.Contains("StatisticsXMLOutput") OrElse _
                    htFiles.Contains("StatisticsHTMLOutput")) And _
                Not (htFiles.Contains("AddedObjXMLOutput") OrElse _
                     htFiles.Contains("AddedObjHTMLOutput") OrElse _
                     htFiles.Contains("AddedObjCSVOutput") OrElse _
                     htFiles.Contains("DeletedObjXMLOutput") OrElse _
                     htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                     htFiles.Contains("DeletedObjCSVOutput")) Then

                htFiles.Remove("ReportInput")
            End If

            If Not (htFiles.Contains("StatisticsXMLOutput") OrElse _
                    htFiles.Contains("StatisticsHTMLOutput")) And _
                (htFiles.Contains("AddedObjXMLOutput") OrElse _
                     htFiles.Contains("AddedObjHTMLOutput") OrElse _
                     htFiles.Contains("AddedObjCSVOutput") OrElse _
                     htFiles.Contains("DeletedObjXMLOutput") OrElse _
                     htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                     htFiles.Contains("DeletedObjCSVOutput")) Then
                htFiles.Remove("StatisticsInput")
            End If

        End If

        ' ReportInput is split into added and deleted inputs, one for each report kind that has an
        ' output. The last branch covers both kinds at once, and also a ReportInput with no report
        ' output at all. In that case CheckOutputFiles later gives both kinds their default
        ' outputs. And binds tighter than OrElse there, so the test reads (added And deleted)
        ' OrElse ReportInput. Without a ReportInput nothing is split, so a report output then
        ' fails with error 5.
        If Not htFiles.Contains("ReportInput") Then Return True
        If (htFiles.Contains("AddedObjXMLOutput") OrElse _
                        htFiles.Contains("AddedObjHTMLOutput") OrElse _
                        htFiles.Contains("AddedObjCSVOutput")) And _
            Not (htFiles.Contains("DeletedObjXMLOutput") OrElse _
                        htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                        htFiles.Contains("DeletedObjCSVOutput")) Then
            htFiles.Add("ReportAddedInput", htFiles.Item("ReportInput"))
        Else
            If Not (htFiles.Contains("AddedObjXMLOutput") OrElse _
                        htFiles.Contains("AddedObjHTMLOutput") OrElse _
                        htFiles.Contains("AddedObjCSVOutput")) And _
                (htFiles.Contains("DeletedObjXMLOutput") OrElse _
                        htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                        htFiles.Contains("DeletedObjCSVOutput")) Then
                htFiles.Add("ReportDeletedInput", htFiles.Item("ReportInput"))
            Else
                If (htFiles.Contains("AddedObjXMLOutput") OrElse _
                        htFiles.Contains("AddedObjHTMLOutput") OrElse _
                        htFiles.Contains("AddedObjCSVOutput")) And _
                    (htFiles.Contains("DeletedObjXMLOutput") OrElse _
                        htFiles.Contains("DeletedObjHTMLOutput") OrElse _
                        htFiles.Contains("DeletedObjCSVOutput")) OrElse _
                    htFiles.Contains("ReportInput") Then
                    htFiles.Add("ReportAddedInput", htFiles.Item("ReportInput"))
                    htFiles.Add("ReportDeletedInput", htFiles.Item("ReportInput"))
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Gives both predefined macro names the value "." before ConfigMacros.ResolveMacros processes
    ''' the configuration document.
    ''' </summary>
    Private Sub ResolveMacros(ByRef xdConf As XmlDocument)
        Dim ht As Hashtable = New Hashtable()
        ht.Add("PredefinedMacroInputDir", ".")
        ht.Add("PredefinedMacroOutputDir", ".")
        ConfigMacros.ResolveMacros(xdConf, ht)
    End Sub

    ''' <summary>
    ''' Takes the CrossDomainInfo element that Misc.GetXmlFromFileInConfig returns for the
    ''' configuration and wraps it in a DBConvertedInfo. GetAllClasses reads its class list.
    ''' </summary>
    Private Function GetDBConvInfo(ByVal xdConf As XmlDocument) As DBConvertedInfo
        Dim xeCrossDomainInfo As XmlElement = Misc.GetXmlFromFileInConfig(xdConf.DocumentElement, "//CrossDomainInfo", "Name")
        Return New DBConvertedInfo(xeCrossDomainInfo)
    End Function

    ''' <summary>
    ''' Takes the first ClassInfo element that has an Output attribute and passes its Name attribute
    ''' value to Misc.SafeLoadXml. The configuration must contain such an element, or
    ''' SelectSingleNode returns Nothing and reading its Attributes throws.
    ''' </summary>
    Private Function GetClassInfos(ByVal xdConf As XmlDocument) As ClassInfoCollection
        Return New ClassInfoCollection(Misc.SafeLoadXml(xdConf.SelectSingleNode("//ClassInfo[@Output]").Attributes("Name").Value).DocumentElement)
    End Function

    Private Function GetAllClasses(ByVal dbConv As DBConvertedInfo) As Hashtable
        Dim ht As Hashtable = New Hashtable()
        Dim dbClassInfo As DBConvertedClassInfo

        For Each dbClassInfo In dbConv.DBClassInfo
            ' Classes with no output name, and the ROOT class in any case, are left out. Keys are
            ' "1" to Count in class order, which AddCollumnsNamesToXD reads back in order.
            If dbClassInfo.OutputClassName <> "" AndAlso UCase(dbClassInfo.OutputClassName) <> "ROOT" Then
                ht.Add(CStr(ht.Count + 1), dbClassInfo.OutputClassName)
            End If
        Next
        Return ht
    End Function

    ''' <summary>
    ''' A null statistics or report document skips its whole group, which happens when that input
    ''' was dropped during validation. Each report output gets its own new document holding a deep
    ''' copy of the AddedObjects or DeletedObjects node. AddCollumnsNamesToXD adds a Classes list to
    ''' that copy, so the report result itself stays unchanged and each output has exactly one list.
    ''' The report result must contain the node that is looked up.
    ''' </summary>
    Private Sub SaveOutput(ByVal ht As Hashtable, ByVal xdStatOut As XmlDocument, _
                                                  ByVal xdRepOut As XmlDocument, ByVal htAllClasses As Hashtable)
        Dim xdaTemp As XmlDocument
        Dim xnaTemp As XmlNode
        If Not xdStatOut Is Nothing Then
            If ht.Contains("StatisticsXMLOutput") Then
                xdStatOut.Save(ht.Item("StatisticsXMLOutput"))
            End If
            If ht.Contains("StatisticsHTMLOutput") Then
                GenerateHTML(xdStatOut, "stattohtml.xsl", ht.Item("StatisticsHTMLOutput"))
            End If
        End If
        If Not xdRepOut Is Nothing Then
            If ht.Contains("AddedObjXMLOutput") Then
                ' The XML output is the copied node plus its class list, saved without any
                ' transform.
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//AddedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "AddedObjects")
                xdaTemp.Save(ht.Item("AddedObjXMLOutput"))
            End If
            If ht.Contains("AddedObjHTMLOutput") Then
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//AddedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "AddedObjects")
                GenerateHTML(xdaTemp, "reportstohtml.xsl", ht.Item("AddedObjHTMLOutput"))
            End If
            ' The CSV goes through GenerateCSV, which writes UTF-16 text using the stylesheet's
            ' output settings.
            If ht.Contains("AddedObjCSVOutput") Then
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//AddedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "AddedObjects")
                GenerateCSV(xdaTemp, "reportstocsv.xsl", ht.Item("AddedObjCSVOutput"))
            End If
            ' The same three steps are repeated for DeletedObjects, with the same stylesheets as
            ' the added objects.
            If ht.Contains("DeletedObjXMLOutput") Then
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//DeletedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "DeletedObjects")
                xdaTemp.Save(ht.Item("DeletedObjXMLOutput"))
            End If
            If ht.Contains("DeletedObjHTMLOutput") Then
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//DeletedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "DeletedObjects")
                GenerateHTML(xdaTemp, "reportstohtml.xsl", ht.Item("DeletedObjHTMLOutput"))
            End If
            If ht.Contains("DeletedObjCSVOutput") Then
                xdaTemp = New XmlDocument
                xnaTemp = xdaTemp.ImportNode(xdRepOut.SelectSingleNode("//DeletedObjects"), True)
                xdaTemp.AppendChild(xnaTemp)
                AddCollumnsNamesToXD(xdaTemp, htAllClasses, "DeletedObjects")
                GenerateCSV(xdaTemp, "reportstocsv.xsl", ht.Item("DeletedObjCSVOutput"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a Classes element under the root named sRootNode, with one Class element per entry,
    ''' each holding a Name attribute. Keys are read as "1" to Count, so the order is the one
    ''' GetAllClasses built. For example, the classes A, ROOT and B give two elements, Name="A" and
    ''' then Name="B". An empty table gives an empty Classes element.
    ''' </summary>
    Private Sub AddCollumnsNamesToXD(ByRef xd As XmlDocument, ByVal htAllClasses As Hashtable, ByVal sRootNode As String)
        Dim xaAtribute As XmlAttribute
        Dim x As Integer
        Dim xeClasses, xeClass As XmlElement
        xeClasses = xd.CreateElement("Classes")
        xd.SelectSingleNode(sRootNode).AppendChild(xeClasses)
        For x = 1 To htAllClasses.Count
            xeClass = xd.CreateElement("Class")
            xaAtribute = xd.CreateAttribute("Name")
            xaAtribute.Value = htAllClasses.Item(CStr(x))

            xeClass.Attributes.Append(xaAtribute)
            xeClasses.AppendChild(xeClass)
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 on success and 1 after any error, whether from argument checks or from an
    ''' exception during generation and saving. A first argument not starting with "/" is the
    ''' configuration path. For example, "tdxmstatgen conf.xml /inp:dir" sets sXMLConfFile to
    ''' "conf.xml", and option parsing starts at index 1.
    ''' </summary>
    Function Main(ByVal CmdArgs() As String) As Integer
        Dim sXMLConfFile As String = ""
        Dim htFiles As New Hashtable

        Dim xdStatOutput As XmlDocument
        Dim xdRepOutput As XmlDocument
        Dim dbConv As DBConvertedInfo
        Dim ci As ClassInfoCollection = Nothing
        Dim xdXMLConf As New XmlDocument
        Dim htAllClasses As New Hashtable
        Dim iStartInd As Integer

        xdStatOutput = Nothing
        xdRepOutput = Nothing
        If CmdArgs.Length < 1 Then
            ErrorInfo(1)
            Return 1
        Else
            If Left(CmdArgs(0), 1) <> "/" Then
                sXMLConfFile = CmdArgs(0)
                iStartInd = 1
            Else
                iStartInd = 0
            End If
        End If

        If Not GetAttribs(htFiles, CmdArgs, iStartInd) Then Return 1
        ' iStartInd = 1 is passed as the flag that says a configuration file was given, which
        ' CheckForXMLConf needs for report outputs.
        If Not CheckAndSetAllParameters(htFiles, iStartInd = 1) Then Return 1
        ' The configuration is read only after the arguments have passed the checks. Without it,
        ' ci stays Nothing and htAllClasses stays empty, which is enough because report generation
        ' then cannot take place.
        If iStartInd = 1 Then
            xdXMLConf.Load(System.IO.Path.GetFullPath(sXMLConfFile))
            ResolveMacros(xdXMLConf)
            dbConv = GetDBConvInfo(xdXMLConf)
            ci = GetClassInfos(xdXMLConf)
            htAllClasses = GetAllClasses(dbConv)
        End If

        ' Generation and saving are inside the Try, so a bad input file, a failed transform or an
        ' unwritable output ends with an error message and exit code 1.
        StartingInfos(htFiles)
        Try
            If htFiles.Contains("StatisticsInput") Then
                xdStatOutput = GenerateStatistics(htFiles.Item("StatisticsInput"))
            End If
            If htFiles.Contains("ReportInput") Then
                xdRepOutput = GenerateReports(htFiles.Item("ReportInput"), ci)
            End If

            ' SaveOutput writes only the outputs whose keys remain in htFiles after validation.
            SaveOutput(htFiles, xdStatOutput, xdRepOutput, htAllClasses)
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("Finish: " & Format(DateTime.Now, "G") & vbNewLine)
        Console.WriteLine("Generation successful!")
        Return 0
    End Function

End Module
