Imports System.Globalization
Imports System.Threading
Imports Torvirio.Lanmelix

''' <summary>
''' MiscNode and ValidateNode behind the licence check (Main.Run), on copies of examples/drawings
''' (with examples/export and examples/hdoc, whose class information and INI file it names).
''' </summary>
Public Class DrawingsTests

    ' A fresh folder holding drawings/, export/ and hdoc/ as examples/ has them; returns drawings/.
    Private Shared Function CopyExamples() As String
        Return Path.Combine(Examples.CopyExamples(New String() {"drawings", "export", "hdoc"}), "drawings")
    End Function

    ' Runs the example configuration over input, in dir as the current folder (where MiscNode puts
    ' the empty raster); only the node named only is kept when it is given.
    Private Shared Function Run(ByVal dir As String, ByVal input As String, Optional ByVal only As String = Nothing) As Integer
        Dim config As XmlDocument = PipelineTests.Load(dir, "TDXMXMLConf.xml")
        If only IsNot Nothing Then
            For Each node As XmlElement In config.SelectNodes("//Node[@Name!='" & only & "']")
                node.ParentNode.RemoveChild(node)
            Next
            config.Save(Path.Combine(dir, "TDXMXMLConf.xml"))
        End If
        Dim previousDir As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            Return RunPipeline(Path.Combine(dir, "TDXMXMLConf.xml"), Path.Combine(dir, input), Nothing)
        Finally
            Environment.CurrentDirectory = previousDir
        End Try
    End Function

    <Fact>
    Public Sub MiscNodeFindsTheDrawingsAndCopiesTheEmptyRasterWithItsTafValuesForTheMissingOne()
        Dim dir As String = CopyExamples()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' TAF values are read with a decimal point, so they are written so in any culture.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Assert.Equal(0, Run(dir, "floor.xml", "Misc"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try

        Dim result As XmlDocument = PipelineTests.Load(dir, "result.xml")
        ' b100-1.dwg is found as a .gif, b100.gif as itself, both in the configured folder.
        Assert.Equal(Path.Combine(dir, "raster", "b100-1.gif") & " b100-1.gif " & Path.Combine(dir, "raster", "b100.gif") & " b100.gif " & _
                     Path.Combine(dir, "b100-2_Empty.GIF") & " b100-2.dwg", Joined(result, "//PhysDoc/@*[name()='AttachFrom' or name()='Name']"))
        Assert.True(File.Exists(Path.Combine(dir, "b100-2_Empty.GIF")))
        ' The empty raster is put where the spots (0..14 x 0..9 m) lie, as a square 14 m wide.
        Dim taf() As String = File.ReadAllLines(Path.Combine(dir, "b100-2_Empty.TAF"))
        For Each line As String In New String() {"Units=7", "XScale=551.181102362205", "YScale=551.181102362205", "XInsertionPoint=0", "YInsertionPoint=-2.5"}
            Assert.Contains(line, taf)
        Next
        Assert.Equal("PhysicalDocumentSubstituted", Joined(PipelineTests.Load(dir, "log.xml"), "/Log/Node[@NodeName='Misc']/Warning/@ID"))
    End Sub

    <Fact>
    Public Sub ValidateNodeRenumbersRepairsAndDeletesSpotsRemapsTheirLinksAndLogsEachProblem()
        Dim dir As String = CopyExamples()

        Assert.Equal(0, Run(dir, "floor.xml", "Validate"))

        Dim result As XmlDocument = PipelineTests.Load(dir, "result.xml")
        Dim db As String = "/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/"
        ' Spots 101..107 become 1..7 in their order; 105 (no area) is deleted, 102 loses its
        ' repeated point.
        Assert.Equal("1 2 4 5 6 7", Joined(result, db & "LogDocs/LogDoc/PhysDoc/Spots/*/*/*/@id"))
        Assert.Equal("0.2,0.2 5.8,0.2 5.8,4.8 0.2,4.8", Joined(result, "//*[@id='5']/*/@points"))
        ' The links follow; those to the deleted spot and to spot 199, which never existed, are gone.
        Assert.Equal("1 5 2 6 4", Joined(result, db & "Links/SpotObjLinks/Link/Spot/@SpotID"))
        Assert.Equal("fix err del err", Joined(result, "//HObject[@Class='ROOM']/@Geometry"))

        Dim log As XmlDocument = PipelineTests.Load(dir, "log.xml")
        Assert.Equal("GeometryProblem GeometryProblem GeometryProblem MissedSpots IncompleteSpots OrphanedSpots", _
                     Joined(log, "/Log/Node[@NodeName='Validate']/Warning/@ID"))
        Dim repaired As XmlNode = log.SelectSingleNode("//Warning[Object/Attrib[@Name='Solution'][@Value='Repaired']]")
        Assert.Equal("Object on NTA layer has spot with 'duplicate points' geometry problem.", repaired.FirstChild.Value)
        Assert.Equal("x3", repaired.SelectSingleNode("Object/Attrib[@Name='XMLID']/@Value").Value)
    End Sub

    <Fact>
    Public Sub ADocumentWithoutSpotsLosesThePhysDocWhoseDrawingIsMissingAndIsNotValidated()
        Dim dir As String = CopyExamples()

        Assert.Equal(0, Run(dir, "nospots.xml"))

        Assert.Null(PipelineTests.Load(dir, "result.xml").SelectSingleNode("//PhysDoc"))
        Dim log As XmlDocument = PipelineTests.Load(dir, "log.xml")
        Assert.Equal("PhysicalDocumentRemoved", Joined(log, "/Log/Node[@NodeName='Misc']/Warning/@ID"))
        Assert.Equal("TFMO Validation skipped.", log.SelectSingleNode("/Log/Node[@NodeName='Validate']/Info").InnerText)
    End Sub

    <Fact>
    Public Sub DeletingIncompleteRepresentationsRemovesTheSpotsAndLinksOfTheIncompleteObjects()
        Dim dir As String = CopyExamples()
        Dim config As String = Path.Combine(dir, "TDXMXMLConf.xml")
        File.WriteAllText(config, File.ReadAllText(config).Replace("""IncompleteRepresentation"" Action=""Report""", """IncompleteRepresentation"" Action=""Delete"""))

        Assert.Equal(0, Run(dir, "floor.xml", "Validate"))

        Dim result As XmlDocument = PipelineTests.Load(dir, "result.xml")
        Assert.Equal("1 2 5 6 7", Joined(result, "//PhysDoc/Spots/*/*/*/@id"))
        Assert.Equal("1 5 2 6", Joined(result, "//SpotObjLinks/Link/Spot/@SpotID"))
        Assert.Equal("del", result.SelectSingleNode("//HObject[ObjectAttr/@Value='x6']/@Geometry").Value)
    End Sub

    <Fact>
    Public Sub AnUnknownProblemAMissingEmptyRasterOrAnInputWithoutItsLinksOrWithTwoSpotDocumentsEndsTheRun()
        Dim dir As String = CopyExamples()
        Dim config As String = File.ReadAllText(Path.Combine(dir, "TDXMXMLConf.xml"))
        Dim floor As String = File.ReadAllText(Path.Combine(dir, "floor.xml"))
        StatGenTests.WriteFile(dir, "nolinks.xml", floor.Replace("SpotObjLinks", "OtherLinks"))
        StatGenTests.WriteFile(dir, "twodocs.xml", floor.Replace("<LogDocs>", "<LogDocs>" & _
            "<LogDoc ID='D2'><PhysDoc><Spots><svg:svg><svg:g><svg:g id='1'/></svg:g></svg:svg></Spots></PhysDoc></LogDoc>"))
        Dim cases(,) As String = { _
            {"Problem=""OrphanedSpots""", "Problem=""Orphans""", "floor.xml", "Invalid specification of <Errors> collection in Config."}, _
            {"/Empty""", "/None""", "floor.xml", "Error:  empty background file '" & Path.Combine(dir, "None.GIF") & "' does not exist"}, _
            {"", "", "nolinks.xml", "Invalid input data - no SpotObjLinks node found."}, _
            {"", "", "twodocs.xml", "Importing more than one logical document in sigle import is not supported."}}

        For i As Integer = 0 To cases.GetUpperBound(0)
            StatGenTests.WriteFile(dir, "TDXMXMLConf.xml", If(cases(i, 0) = "", config, config.Replace(cases(i, 0), cases(i, 1))))
            Assert.Equal(1, Run(dir, cases(i, 2)))
            Assert.Equal(cases(i, 3), PipelineTests.Load(dir, "log.xml").SelectSingleNode("/Log//Error[@ID='RunFailed']").InnerText)
        Next
    End Sub

End Class
