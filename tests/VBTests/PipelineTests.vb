Imports Torvirio.Lanmelix

''' <summary>
''' The pipeline behind its licence check (Main.Run), on copies of examples/input, and XmlSplitter.
''' </summary>
Public Class PipelineTests

    ' A fresh folder holding the example configuration, stylesheet and inputs.
    Private Shared Function CopyExamples() As String
        ' Examples.CopyExamples gives the root of a new copy. The configuration, stylesheet and
        ' inputs lie in its input subfolder, so that subfolder is what the tests get as dir.
        Return Path.Combine(Examples.CopyExamples(New String() {"input"}), "input")
    End Function

    ''' <summary>
    ''' Config and input are file names resolved inside dir. Output receives the text the run writes
    ''' to the console, and the result is the run's exit code, which the tests below expect as 0 for
    ''' a finished run and 1 for a failed one.
    ''' </summary>
    Private Shared Function Run(ByVal dir As String, ByVal config As String, ByVal input As String, ByRef output As String) As Integer
        Return RunPipeline(Path.Combine(dir, config), Path.Combine(dir, input), output)
    End Function

    ''' <summary>
    ''' Friend so that ScreensTests can load the files of its own copies through it.
    ''' </summary>
    Friend Shared Function Load(ByVal dir As String, ByVal name As String) As XmlDocument
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(dir, name))
        Return doc
    End Function

    <Fact>
    Public Sub TheCommandLineTakesAnAbsolutePathFirstAsConfigurationAndDefaultsOutputAndLogBesideTheInput()
        ' The first argument is read as the configuration even though it starts with a slash, and
        ' the switch is recognised in upper case (/INP) as well.
        Dim args As StartingArguments = StartingArguments.Parse(New String() {"/cfg/c.xml", "/INP:/data/in.xml", "/batch"})

        Assert.Equal(Path.GetFullPath("/cfg/c.xml"), args.ConfigFile)
        ' With no /out or /log, both default to fixed names in the input's folder, so /data/in.xml
        ' gives /data/result.xml and /data/log.xml. GetFullPath on the expected side keeps the
        ' comparison valid where rooted paths gain a drive.
        Assert.Equal(Path.GetFullPath("/data/result.xml"), args.OutputFile)
        Assert.Equal(Path.GetFullPath("/data/log.xml"), args.LogFile)
        Assert.True(args.IsBatch)
        ' Without /batch IsBatch is false, and an explicit /log is accepted.
        Assert.False(StartingArguments.Parse(New String() {"c.xml", "/inp:in.xml", "/log:l.xml"}).IsBatch)
        ' An output file without an input file is refused with ArgumentException, and so is a
        ' switch given twice.
        Assert.Throws(Of ArgumentException)(Function() StartingArguments.Parse(New String() {"c.xml", "/out:o.xml"}))
        Assert.Throws(Of ArgumentException)(Function() StartingArguments.Parse(New String() {"c.xml", "/inp:a", "/inp:b"}))
    End Sub

    <Fact>
    Public Sub TheExampleRunsThroughInputNodeIntoTheExchangeFormatWithALog()
        Dim dir As String = CopyExamples()
        Dim console As String = Nothing

        ' Exit code 0 means the example ran to the end; the console text captured here is searched
        ' further down.
        Assert.Equal(0, Run(dir, "TDXMXMLConf.xml", "estate.xml", console))

        Dim result As XmlDocument = Load(dir, "result.xml")
        ' Every later query starts from the Root object of the Estates hierarchy in the exchange
        ' format.
        Dim root As XmlNode = result.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Hierarchies/Hierarchy[@Name='Estates']/HObject[@Class='Root']")
        Assert.Equal("Kvarnen 1", root.SelectSingleNode("HObject[@Class='FASTIGHET']/ObjectAttr[@Name='BETECKNING']/@Value").Value)
        ' The two BYGGNADSVERKET objects are grandchildren of root, one level below one of its
        ' children.
        Assert.Equal(2, root.SelectNodes("HObject/HObject[@Class='BYGGNADSVERKET']").Count)
        ' Parentage is kept per object: the object with FI2ID bv2 carries the child whose
        ' BETECKNING is B101.
        Assert.Equal("B101", root.SelectSingleNode("//HObject[ObjectAttr[@Name='FI2ID'][@Value='bv2']]/HObject/ObjectAttr[@Name='BETECKNING']/@Value").Value)
        ' Every object gets its own XML id.
        Dim ids As New Hashtable()
        ' The query begins with //, so it searches the whole result document rather than only
        ' below root.
        For Each id As XmlAttribute In root.SelectNodes("//ObjectAttr[@Name='XMLID']/@Value")
            ' Hashtable.Add throws on a key already present, so a repeated id fails the test here,
            ' before the count is checked.
            ids.Add(id.Value, id)
        Next
        Assert.Equal(6, ids.Count)

        Dim log As XmlDocument = Load(dir, "log.xml")
        ' The log records the Input node's configuration with its class and a Param holding a Node
        ' element.
        Assert.NotNull(log.SelectSingleNode("/Log/Configuration[@Name='Input'][@Class='Torvirio.Lanmelix.InputNode']/Param/Node"))
        Assert.NotNull(log.SelectSingleNode("/Log/Node[@NodeName='Input']"))
        ' The console text that Run handed back holds the node's start message.
        Assert.Contains("Processing for node 'Input' started.", console)
        ' A single property is not split.
        Assert.False(File.Exists(Path.Combine(dir, "estate_0001.xml")))
    End Sub

    <Fact>
    Public Sub AnFI2002FileWithTwoPropertiesIsSplitAndEachPartIsRunWithItsOwnOutputAndLog()
        Dim dir As String = CopyExamples()

        Assert.Equal(0, Run(dir, "TDXMXMLConf.xml", "estates2.xml", Nothing))

        Dim names() As String = {"Kvarnen 1", "Bruket 2"}
        Dim buildings() As String = {"A", "W"}
        For i As Integer = 1 To 2
            ' Parts are named after the input with a four-digit counter from 0001, so estates2.xml
            ' gives estates2_0001.xml and estates2_0002.xml.
            Dim part As XmlDocument = Load(dir, String.Format("estates2_000{0}.xml", i))
            Assert.Equal(1, part.GetElementsByTagName("FASTIGHET", "http://www.fi2992.se/bygginfo_001").Count)
            ' Result and log of each part take the part's counter, in the input's order: the first
            ' property and building A go to _0001.
            Dim result As XmlDocument = Load(dir, String.Format("result_000{0}.xml", i))
            Assert.Equal(names(i - 1), result.SelectSingleNode("//HObject[@Class='FASTIGHET']/ObjectAttr[@Name='BETECKNING']/@Value").Value)
            Assert.Equal(buildings(i - 1), result.SelectSingleNode("//HObject[@Class='BYGGNADSVERKET']/ObjectAttr[@Name='BETECKNING']/@Value").Value)
            Assert.Equal(1, result.SelectNodes("//HObject[@Class='BYGGNADSVERKET']").Count)
            Assert.NotNull(Load(dir, String.Format("log_000{0}.xml", i)).SelectSingleNode("/Log/Node[@NodeName='Input']"))
        Next
        ' Once the input is split, no unnumbered result is written.
        Assert.False(File.Exists(Path.Combine(dir, "result.xml")))
    End Sub

    <Fact>
    Public Sub XmlSplitterSplitsAnFI2Version122MessageIntoOnePropertyWithItsOwnItemsPerFile()
        Dim dir As String = StatGenTests.NewDir()
        ' One property item nesting a structure, floor, space and area reference; {0} numbers
        ' every id, so item 1 gives P1, S1, F1, R1 and A1.
        Dim item As String = _
            "<fi2:fi2propertyitem><fi2:fi2propertyid><fi2:fi2itemid>P{0}</fi2:fi2itemid></fi2:fi2propertyid>" & _
            "<fi2:fi2structureitem><fi2:fi2structureid><fi2:fi2itemid>S{0}</fi2:fi2itemid></fi2:fi2structureid>" & _
            "<fi2:fi2flooritem><fi2:fi2floorid><fi2:fi2itemid>F{0}</fi2:fi2itemid></fi2:fi2floorid>" & _
            "<fi2:fi2spaceitem><fi2:fi2spaceid><fi2:fi2itemid>R{0}</fi2:fi2itemid>" & _
            "<fi2:fi2itemappareaitem><fi2:fi2apparea_id>A{0}</fi2:fi2apparea_id></fi2:fi2itemappareaitem></fi2:fi2spaceid>" & _
            "</fi2:fi2spaceitem></fi2:fi2flooritem></fi2:fi2structureitem></fi2:fi2propertyitem>"
        ' The list entries, one per pipe-separated piece, in the order of the list names below
        ' with the area item last; each is formatted for items 1 and 2.
        Dim data As String = "<fi2:fi2property id='P{0}'/>|<fi2:fi2structure id='S{0}'/>|<fi2:fi2floor id='F{0}'/>|<fi2:fi2space id='R{0}'/>|<fi2:fi2appareaitem id='A{0}'/>"
        Dim lists() As String = {"fi2propertylist", "fi2structurelist", "fi2floorlist", "fi2spacelist"}
        ' Both property items sit in one view, so before splitting the message holds two of
        ' everything.
        Dim xml As String = "<fi2:fi2propertymessage xmlns:fi2='http://www.fi2.se/schemas/1.22'><fi2:fi2messageheader/><fi2:fi2messagedata>" & _
            "<fi2:fi2viewlist><fi2:fi2propertyview_006>" & String.Format(item, 1) & String.Format(item, 2) & "</fi2:fi2propertyview_006></fi2:fi2viewlist><fi2:fi2datalist>"
        For i As Integer = 0 To 3
            xml &= "<fi2:" & lists(i) & ">" & String.Format(data.Split("|"c)(i), 1) & String.Format(data.Split("|"c)(i), 2) & "</fi2:" & lists(i) & ">"
        Next
        ' The area list also holds an entry D with usage DOKUMENT that neither item references.
        xml &= "</fi2:fi2datalist><fi2:fi2apparealist><fi2:fi2appareaitem usage='DOKUMENT' id='D'/>" & _
            String.Format(data.Split("|"c)(4), 1) & String.Format(data.Split("|"c)(4), 2) & "</fi2:fi2apparealist></fi2:fi2messagedata></fi2:fi2propertymessage>"
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Assert.Equal(StartingArguments.XmlVersion.FI2Version122, StartingArguments.GetXmlVersion(doc))

        Dim splitter As New XmlSplitter()
        ' Output files go to dir and are named from the base msg.
        splitter.Init(doc, StartingArguments.XmlVersion.FI2Version122, New DirectoryInfo(dir), "msg")
        Dim files As ArrayList = splitter.SplitXml()

        Assert.Equal(2, files.Count)
        ' SplitXml returns full paths in part order, the counter starting at 0001.
        Assert.Equal(Path.Combine(dir, "msg_0002.xml"), files(1))
        Dim second As New XmlDocument()
        second.Load(CStr(files(1)))
        ' The second part keeps only the ids of item 2, plus D.
        Assert.Equal("P2 S2 F2 R2 D A2", Joined(second, "//@id"))
        Assert.Equal(1, second.GetElementsByTagName("fi2propertyitem", "http://www.fi2.se/schemas/1.22").Count)
    End Sub

    <Fact>
    Public Sub ANodeClassThatDoesNotExistEndsTheRunWithAMessageOnTheConsoleAndInTheLog()
        Dim dir As String = CopyExamples()
        StatGenTests.WriteFile(dir, "bad.xml", File.ReadAllText(Path.Combine(dir, "TDXMXMLConf.xml")).Replace("Torvirio.Lanmelix.InputNode", "Torvirio.Lanmelix.NoSuchNode"))
        Dim console As String = Nothing

        ' The failure ends the run with exit code 1 rather than an exception, and no result is
        ' written.
        Assert.Equal(1, Run(dir, "bad.xml", "estate.xml", console))

        Assert.Contains("There is no class 'Torvirio.Lanmelix.NoSuchNode' in the assembly 'Lanmelix'.", console)
        Assert.Contains("NoSuchNode", Load(dir, "log.xml").SelectSingleNode("/Log/Error").InnerText)
        Assert.False(File.Exists(Path.Combine(dir, "result.xml")))
    End Sub

    <Fact>
    Public Sub InputNodeRunsAnInputItsSchemaAcceptsAndRefusesOneItsSchemaRejects()
        Dim dir As String = CopyExamples()
        ' A schema whose FI2002 root requires a VERSION attribute and lets any content through
        ' unchecked.
        StatGenTests.WriteFile(dir, "fi2.xsd", _
            "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='http://www.fi2992.se/bygginfo_001'>" & _
            "<xs:element name='FI2002'><xs:complexType><xs:sequence><xs:any processContents='skip' minOccurs='0' maxOccurs='unbounded'/></xs:sequence>" & _
            "<xs:attribute name='VERSION' use='required'/></xs:complexType></xs:element></xs:schema>")
        ' The XSDFile element is inserted just before <Params> in a copy of the configuration.
        StatGenTests.WriteFile(dir, "xsd.xml", File.ReadAllText(Path.Combine(dir, "TDXMXMLConf.xml")).Replace("<Params>", _
            "<XSDFile Apply='1' Name='$(EXAMPLES)/fi2.xsd' Namespace='http://www.fi2992.se/bygginfo_001'/><Params>"))
        ' Adding VERSION to the root makes the example input fit the schema; estate.xml itself
        ' stays without it.
        StatGenTests.WriteFile(dir, "versioned.xml", File.ReadAllText(Path.Combine(dir, "estate.xml")).Replace("<f:FI2002 ", "<f:FI2002 VERSION='1' "))

        Assert.Equal(0, Run(dir, "xsd.xml", "versioned.xml", Nothing))
        Assert.Equal("Validation OK", Load(dir, "log.xml").SelectSingleNode("/Log/Node/Info[@ID='miValidation']").InnerText)
        ' The unchanged input lacks VERSION, so validation fails and the run returns 1.
        Assert.Equal(1, Run(dir, "xsd.xml", "estate.xml", Nothing))
        Assert.Equal("Validation failed", Load(dir, "log.xml").SelectSingleNode("/Log/Node[@NodeName='Input']/Error").InnerText)
    End Sub

End Class
