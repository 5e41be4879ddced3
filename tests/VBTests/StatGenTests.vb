Imports System.Reflection

''' <summary>
''' tdxmstatgen, run as the program itself from bin/, on a log and a matching result.
''' </summary>
Public Class StatGenTests

    ''' <summary>
    ''' Each call gives a new, empty folder under the temp path, so the tests never read each
    ''' other's files; nothing here deletes it afterwards.
    ''' </summary>
    Friend Shared Function NewDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "lanmelix-test-" & Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' Overwrites any file of that name and returns its full path, so WriteConfig can hand the last
    ''' written file straight back.
    ''' </summary>
    Friend Shared Function WriteFile(ByVal dir As String, ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(dir, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ' A configuration whose class information (a macro names its folder) has BUILDING and ROOM,
    ' described by their NAME and RNAME fields, below ROOT.
    Friend Shared Function WriteConfig(ByVal dir As String) As String
        ' ROOM's ID block lists RNO plus BNO marked with Source '..', while BUILDING's block has
        ' BNO alone.
        WriteFile(dir, "ci.xml", _
            "<ClassInfos TOBISDomain='DOM'>" & _
            "<ClassInfo><ClassName>BUILDING</ClassName><TOBISClassName>BLD</TOBISClassName><GlobalIDFieldName>GUID</GlobalIDFieldName>" & _
            "<DescrFieldName>NAME</DescrFieldName><IDBlockFields><Field>BNO</Field></IDBlockFields></ClassInfo>" & _
            "<ClassInfo><ClassName>ROOM</ClassName><TOBISClassName>RM</TOBISClassName><GlobalIDFieldName>GUID</GlobalIDFieldName>" & _
            "<DescrFieldName>RNAME</DescrFieldName><IDBlockFields><Field>RNO</Field><Field Source='..'>BNO</Field></IDBlockFields></ClassInfo>" & _
            "</ClassInfos>")
        ' Room is nested in Building, which is nested in ROOT; BNO is Building's key on both
        ' sides, and Name maps to NAME or RNAME.
        WriteFile(dir, "dbconv.xml", _
            "<TDXMDBConfig xmlns='http://schemas.example/LANMELIX/TDXMDBConfig_1.xsd'><Objects>" & _
            "<Object FI2Object='ROOT' DBObject='ROOT'><Object FI2Object='Building' DBObject='BUILDING'>" & _
            "<Attrib FI2Field='Name' DBField='NAME'/><Attrib FI2Field='No' DBField='BNO' DBKey='1' FI2Key='1'/>" & _
            "<Object FI2Object='Room' DBObject='ROOM'><Attrib FI2Field='Name' DBField='RNAME'/></Object>" & _
            "</Object></Object></Objects></TDXMDBConfig>")
        ' The DATA macro holds the folder's absolute path, so the $(DATA) references resolve
        ' whatever the current directory is; the returned path is this main configuration.
        Return WriteFile(dir, "TDXMXMLConf.xml", _
            "<TDXMPPConfiguration><TDXMPPConfig><ConfigMacros><Macro Name='DATA' Value='" & dir & "'/></ConfigMacros></TDXMPPConfig>" & _
            "<Nodes><Node Name='Match'><ClassInfo Name='$(DATA)/ci.xml' Output='1'/><CrossDomainInfo Name='$(DATA)/dbconv.xml'/></Node></Nodes>" & _
            "</TDXMPPConfiguration>")
    End Function

    ' Runs in dir, as a user would with relative names: a first argument starting with "/" is taken
    ' for an option.
    Private Shared Function RunStatGen(ByVal dir As String, ByRef output As String, ByVal ParamArray args() As String) As Integer
        ' ExecuteAssembly runs the program's entry point inside this AppDomain, so it shares
        ' Console.Out and the current directory with the test; both are swapped before the run and
        ' restored in Finally, and the entry point's result is returned as the exit code.
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(StatGenTests).Assembly.Location), "tdxmstatgen.exe")
        Dim writer As New StringWriter()
        Dim previous As TextWriter = Console.Out
        Dim previousDir As String = Environment.CurrentDirectory
        Console.SetOut(writer)
        Environment.CurrentDirectory = dir
        Try
            Return AppDomain.CurrentDomain.ExecuteAssembly(exe, args)
        Finally
            Environment.CurrentDirectory = previousDir
            Console.SetOut(previous)
            ' Assigned in Finally, so the captured text is still available when the program
            ' throws.
            output = writer.ToString()
        End Try
    End Function

    ''' <summary>
    ''' The xpath should select attributes or text nodes, whose Value is their text; the values are
    ''' joined with "|" in document order, so "a|b" means two matches.
    ''' </summary>
    Private Shared Function Rows(ByVal file As String, ByVal xpath As String) As String
        Dim doc As New XmlDocument()
        doc.Load(file)
        Dim values As New List(Of String)
        For Each node As XmlNode In doc.SelectNodes(xpath)
            values.Add(node.Value)
        Next
        Return String.Join("|", values.ToArray())
    End Function

    <Fact>
    Public Sub WritesStatisticsAndReportsOfALogAndAResultAsXmlHtmlAndCsv()
        Dim dir As String = NewDir()
        WriteConfig(dir)
        ' The out folder holds both the inputs and the reports, and /inp:out names it relative to
        ' dir.
        Dim out As String = Path.Combine(dir, "out")
        Directory.CreateDirectory(out)
        ' Input has only an Info and Match has one Error and two Warnings, which gives the counts
        ' 0|1|1 and 0|2|2 asserted below, the last being Total.
        WriteFile(out, "log.xml", _
            "<Log StartTime='2024-05-02T10:00:00'><Configuration Name='Match'><Param ID='Config'>Configuration read</Param></Configuration>" & _
            "<Node NodeName='Input'><Info ID='miValidation'>Validation OK</Info></Node>" & _
            "<Node NodeName='Match'><Error ID='WrongKey'>Key is wrong.<Object Class='ROOM'><Attrib Name='XMLID' Value='r9'/></Object></Error>" & _
            "<Warning ID='ObjectAlreadyMatched'>Matched twice.</Warning><Warning ID='WrongCommit'>Moved.</Warning></Node></Log>")
        ' Main House is 'upd' yet is expected in both the added and the deleted reports next to
        ' its rooms, while Office, 'unc', appears in neither.
        WriteFile(out, "result.xml", _
            "<LANMELIXNodeInput><TorvirioDataExchangeFormat><HDocDatabase><Hierarchies><Hierarchy Name='H'><HObject Class='ROOT'>" & _
            "<HObject Class='BUILDING' Status='upd'><ObjectAttr Name='NAME' Value='Main House'/>" & _
            "<HObject Class='ROOM' Status='add'><ObjectAttr Name='RNAME' Value='Kitchen'/></HObject>" & _
            "<HObject Class='ROOM' Status='unc'><ObjectAttr Name='RNAME' Value='Office'/></HObject>" & _
            "<HObject Class='ROOM' Status='del'><ObjectAttr Name='RNAME' Value='Cellar'/></HObject></HObject>" & _
            "<HObject Class='BUILDING' Status='add'><ObjectAttr Name='NAME' Value='Garage'/></HObject>" & _
            "</HObject></Hierarchy></Hierarchies></HDocDatabase></TorvirioDataExchangeFormat></LANMELIXNodeInput>")
        Dim output As String = Nothing

        ' The captured output is the assert's message, so a failed run shows what the program
        ' printed.
        Assert.True(RunStatGen(dir, output, "TDXMXMLConf.xml", "/inp:out") = 0, output)

        Dim stats As String = Path.Combine(out, "statistics.xml")
        Assert.Equal("Input|Match|Total", Rows(stats, "//Node/@Name"))
        Assert.Equal("0|1|1", Rows(stats, "//Node/@Errors"))
        Assert.Equal("0|2|2", Rows(stats, "//Node/@Warnings"))
        ' Built from the error's Object: its Class, then Name=Value of its Attrib, giving "ROOM
        ' XMLID=r9".
        Assert.Equal("ROOM XMLID=r9", Rows(stats, "//Message[@Type='Error']/@Object"))
        ' The HTML must parse as XML here; cells 2 and 3 of the Match row in the first table hold
        ' its 1 error and 2 warnings.
        Assert.Equal("1|2", Rows(Path.Combine(out, "statistics.html"), "//table[1]/tr[td='Match']/td[position()=2 or position()=3]/text()"))
        Assert.Equal("BUILDING|ROOM", Rows(Path.Combine(out, "addedobjects.xml"), "//Class/@Name"))
        Assert.Equal("Main House|Kitchen|Garage", Rows(Path.Combine(out, "addedobjects.xml"), "//Object/@Description"))
        Assert.Equal("Main House|Cellar", Rows(Path.Combine(out, "deletedobjects.html"), "//td/text()"))
        ' One column per class: the header row has the class names and the next row the deleted
        ' descriptions; carriage returns are dropped so the line ending doesn't matter.
        Assert.Equal("""BUILDING"",""ROOM""" & vbLf & """Main House"",""Cellar""" & vbLf, _
                     IO.File.ReadAllText(Path.Combine(out, "deletedobjects.csv")).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub MissingInputFileGivesItsErrorAndTheUsage()
        Dim output As String = Nothing

        ' The fresh folder has no log.xml, so the run ends with exit code 1 after printing the
        ' error and the usage.
        Assert.Equal(1, RunStatGen(NewDir(), output, "/ins:log.xml"))

        Assert.Contains("Error: Input file does not exist", output)
        Assert.Contains("Usage: tdxmstatgen [<XMLConf_File>] [Options]", output)

        ' A report output without a report input.
        Dim dir As String = NewDir()
        WriteFile(dir, "log.xml", "<Log/>")
        ' Here the log exists, but /oax asks for an added-objects report while no result input is
        ' named, so the run still fails with 1.
        Assert.Equal(1, RunStatGen(dir, output, "/ins:log.xml", "/oax:added.xml"))
        Assert.Contains("Error: You must specified input file or directory", output)
    End Sub

End Class
