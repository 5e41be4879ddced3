Imports Torvirio.Lanmelix

''' <summary>
''' ExportNode behind the licence check (Main.Run), on copies of examples/export and examples/hdoc.
''' </summary>
Public Class ExportTests

    ' A fresh folder holding export/ and hdoc/ as examples/ has them; returns the export folder.
    Private Shared Function CopyExamples() As String
        ' hdoc/ sits beside export/ in the same fresh folder, and the configuration refers to it.
        Return Path.Combine(Examples.CopyExamples(New String() {"export", "hdoc"}), "export")
    End Function

    ''' <summary>
    ''' Unlike a run with a changed current folder, this one runs in place. The captured console
    ''' text is dropped.
    ''' </summary>
    Private Shared Function Run(ByVal dir As String, ByVal input As String) As Integer
        Return RunPipeline(Path.Combine(dir, "TDXMXMLConf.xml"), Path.Combine(dir, input), Nothing)
    End Function

    ''' <summary>
    ''' This is the first Error anywhere under Log. It throws if the log holds none.
    ''' </summary>
    Private Shared Function LoggedError(ByVal dir As String) As String
        Return PipelineTests.Load(dir, "log.xml").SelectSingleNode("/Log//Error").InnerText
    End Function

    <Fact>
    Public Sub TheExampleExportsTheFloorsSubtreeWithItsDrawingAndAnXmlIdForEachObject()
        Dim dir As String = CopyExamples()

        Assert.Equal(0, Run(dir, "floor.xml"))

        Dim result As XmlDocument = PipelineTests.Load(dir, "result.xml")
        Dim db As XmlNode = result.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase")
        Dim floor As XmlNode = db.SelectSingleNode("Hierarchies/Hierarchy[@Name='Buildings']/HObject[@Class='Root']/HObject[@Class='BUILDING']/HObject[@Class='FLOOR']")
        Assert.Equal("B100-1", floor.SelectSingleNode("ObjectAttr[@Name='FLOORID']/@Value").Value)
        ' The subtree below the floor, and the branch above it: no other floor or building.
        Assert.Equal("B100 B100-1 B100-1-101 B100-1-102", Joined(db, "//HObject/ObjectAttr[@Name='BNR' or @Name='FLOORID' or @Name='ROOMID'][1]/@Value"))
        ' Hashtable.Add throws on a duplicate key, so the loop also checks that each XMLID is
        ' unique. ObjectAttr[1][@Name='XMLID'] requires XMLID to be each object's first attribute;
        ' otherwise .Value is read on Nothing.
        Dim ids As New Hashtable()
        For Each obj As XmlElement In db.SelectNodes("//HObject")
            ids.Add(obj.SelectSingleNode("ObjectAttr[1][@Name='XMLID']/@Value").Value, obj)
        Next
        ' That is five objects: one more than the four carrying a BNR, FLOORID or ROOMID key
        ' above.
        Assert.Equal(5, ids.Count)
        ' The floor's drawing comes back from its .tvd file, and the package is gone.
        Assert.Equal(2, db.SelectNodes("LogDocs/LogDoc[@ID='DOC-B100-1']/PhysDoc/Spots/*[local-name()='svg']/*/*").Count)
        Assert.Equal(2, db.SelectNodes("Links/SpotObjLinks/Link").Count)
        ' The ordinal sort puts upper case first, so ClassInfo and TDXMXMLConf come before floor,
        ' log and result. No other file may be left at the top level.
        Dim files() As String = Array.ConvertAll(Directory.GetFiles(dir), Function(f) Path.GetFileName(f))
        Array.Sort(files, StringComparer.Ordinal)
        Assert.Equal(New String() {"ClassInfo.xml", "TDXMXMLConf.xml", "floor.xml", "log.xml", "result.xml"}, files)
    End Sub

    <Fact>
    Public Sub AClassTheDatabaseDoesNotKnowOrAMissingObjectEndsTheExportWithTheNodesError()
        Dim dir As String = CopyExamples()
        ' Only the class information learns the GARAGE class, with GID as its ID field.
        StatGenTests.WriteFile(dir, "ClassInfo.xml", File.ReadAllText(Path.Combine(dir, "ClassInfo.xml")).Replace("</ClassInfos>", _
            "<ClassInfo><ClassName>GARAGE</ClassName><TOBISClassName/><GlobalIDFieldName>GUID</GlobalIDFieldName>" & _
            "<DescrFieldName>NAME</DescrFieldName><IDBlockFields><Field>GID</Field></IDBlockFields></ClassInfo></ClassInfos>"))
        Dim floor As String = File.ReadAllText(Path.Combine(dir, "floor.xml"))
        ' The two replacements chain: FLOORID first becomes GARAGEID, then GID, which matches the
        ' new class's ID field.
        StatGenTests.WriteFile(dir, "garage.xml", floor.Replace("FLOOR", "GARAGE").Replace("GARAGEID", "GID"))
        ' This input names floor B999-1, which the database does not hold.
        StatGenTests.WriteFile(dir, "missing.xml", floor.Replace("B100-1", "B999-1"))

        Assert.Equal(1, Run(dir, "garage.xml"))
        Assert.Equal("Export from HyperDoc has failed.", LoggedError(dir))
        ' A failed export writes no result file.
        Assert.False(File.Exists(Path.Combine(dir, "result.xml")))

        Assert.Equal(1, Run(dir, "missing.xml"))
        ' A root object that cannot be found is reported against the ExportRootObject setting.
        Assert.Equal("Improper 'ExportRootObject = FLOOR' in config file.", LoggedError(dir))
    End Sub

End Class
