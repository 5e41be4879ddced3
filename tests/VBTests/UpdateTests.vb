Imports Torvirio.Lanmelix

''' <summary>
''' UpdateNode behind the licence check (Main.Run), on copies of examples/import and examples/input:
''' import/TDXMXMLConf-import.xml runs InputNode, DomainsNode, MatchingNode and UpdateNode over
''' input/estate.xml against the TOBIS stand-in, started here on a free port with the copy of
''' import/tobis.xml, and imports into the copy of the database import/hdoc.xml.
''' </summary>
Public Class UpdateTests

    Private Const Config As String = "TDXMXMLConf-import.xml"
    Private Const A102Guid As String = "ea15c3ab-67b0-4f8b-8912-10c633224ed6"

    ' Copies the examples with the edits and runs the import, expecting its result; returns the
    ' copy's folder.
    Private Shared Function Run(ByVal expected As Integer, ByVal ParamArray edits() As String) As String
        Dim dir As String = MatchingTests.CopyExamples(edits)
        DomainsTests.RunWithTobis(dir, Config, expected, True)
        Return dir
    End Function

    ' The copy's data file of the database (hdoc.xml) or TOBIS (tobis.xml).
    Private Shared Function Data(ByVal dir As String, ByVal file As String) As XmlDocument
        Return MatchingTests.Load(dir, Path.Combine("..", "import", file))
    End Function

    ' The database's object of that type and key (its field is the type's name with ID).
    Private Shared Function InDatabase(ByVal dir As String, ByVal type As String, ByVal key As String) As XmlElement
        Return CType(Data(dir, "hdoc.xml").SelectSingleNode("//DBObject[@Type='" & type & "'][ObjectAttr[@Name='" & type & "ID'][@Value='" & key & "']]"), XmlElement)
    End Function

    ' The value TOBIS holds for the GUID's object in the ID block of that domain (1 FI2, 2 Estates).
    Private Shared Function InTobis(ByVal dir As String, ByVal guid As String, ByVal domain As Integer) As String
        Return Data(dir, "tobis.xml").SelectSingleNode("//Object[@GUID='" & guid & "']/IDBlock[@Domain='" & domain & "']/Property/@Value").Value
    End Function

    <Fact>
    Public Sub TheExampleRegistersWhatTobisLacksImportsTheObjectsAndASecondRunFindsThemAllUnchanged()
        Dim dir As String = Run(0)

        ' The new building and room are in TOBIS in both domains and in the database with TOBIS's GUID.
        Dim building As XmlElement = InDatabase(dir, "BUILDING", "B")
        Assert.Equal("B", InTobis(dir, MatchingTests.Value(building, "GUID"), 1))
        Assert.Equal("B", InTobis(dir, MatchingTests.Value(building, "GUID"), 2))
        Assert.Equal("Kvarnen 1", MatchingTests.Value(building, "ESTATEID"))
        Dim room As XmlElement = InDatabase(dir, "ROOM", "B101")
        Assert.Equal("B101", InTobis(dir, MatchingTests.Value(room, "GUID"), 2))
        Assert.Equal("B", MatchingTests.Value(room, "BUILDINGID"))
        ' Building A, known to TOBIS in the FI2 domain only, now also in the database's.
        Assert.Equal("A", InTobis(dir, "8047913e-22f9-40f1-ab0a-38a72cb91764", 2))
        ' Room A101 is updated, room A103 deleted, the others are kept.
        Assert.Equal("Hall", MatchingTests.Value(InDatabase(dir, "ROOM", "A101"), "NAME"))
        Assert.Null(InDatabase(dir, "ROOM", "A103"))
        Assert.Equal(6, Data(dir, "hdoc.xml").SelectNodes("//DBObject").Count)
        Assert.Null(Data(dir, "hdoc.xml").SelectSingleNode("//ObjectAttr[@Name='XMLID']"))
        Assert.Equal("TorvirioDataExchangeFormat", MatchingTests.Load(dir, "result.xml").DocumentElement.Name)

        Dim database As String = File.ReadAllText(Path.Combine(dir, "import", "hdoc.xml"))
        Dim tobis As String = File.ReadAllText(Path.Combine(dir, "import", "tobis.xml"))
        DomainsTests.RunWithTobis(dir, Config, 0, True)
        Dim result As XmlDocument = MatchingTests.Load(dir, "result.xml")
        Assert.Equal(6, result.SelectNodes("//Hierarchy//HObject[@Status='unc']").Count)
        Assert.Equal(6, result.SelectNodes("//Hierarchy//HObject[@Status]").Count)
        Assert.Equal(database, File.ReadAllText(Path.Combine(dir, "import", "hdoc.xml")))
        Assert.Equal(tobis, File.ReadAllText(Path.Combine(dir, "import", "tobis.xml")))
    End Sub

    <Fact>
    Public Sub WithoutTobisAddedUpdatedAndDeletedObjectsAreImportedAsMarked()
        Dim dir As String = Run(0, "import/" & Config, "Available=""1""", "Available=""0""")

        ' Not registered: the new objects keep the input's empty GUID and are added.
        Dim result As XmlDocument = MatchingTests.Load(dir, "result.xml")
        Assert.Equal("add", MatchingTests.Find(result, "B101").GetAttribute("Status"))
        Assert.Equal("", MatchingTests.Value(InDatabase(dir, "BUILDING", "B"), "GUID"))
        Assert.Equal("B", MatchingTests.Value(InDatabase(dir, "ROOM", "B101"), "BUILDINGID"))
        Assert.Equal("Hall", MatchingTests.Value(InDatabase(dir, "ROOM", "A101"), "NAME"))
        Assert.Null(InDatabase(dir, "ROOM", "A103"))

        ' With TOBIS, an input without TOBISActions (Update right after Input) goes on to the
        ' import, which refuses the input's own classes.
        dir = Run(1, "import/" & Config, "<Node Name=""Domains""", "<!--Node Name=""Domains""", "import/" & Config, "<Node Name=""Update""", "--><Node Name=""Update""")
        Assert.Equal("The hierarchy 'Estates' has no class 'FASTIGHET'.", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub DeletedObjectsAreStrippedUnlessConfiguredAndTheActionProceeds()
        ' Stripped by default, or by the action skip: the room stays in the database.
        Dim dir As String = Run(0, "import/" & Config, "<StripDeletedObjectsInfoToAvoidDelFromDB Apply=""0""/>", "")
        Assert.NotNull(InDatabase(dir, "ROOM", "A103"))
        Assert.Equal("del", MatchingTests.Find(MatchingTests.Load(dir, "result.xml"), "A103").GetAttribute("Status"))
        dir = Run(0, "import/" & Config, "Id=""ObjectsToBeDeletedFromDB"" Action=""proceed""", "Id=""ObjectsToBeDeletedFromDB"" Action=""skip""")
        Assert.NotNull(InDatabase(dir, "ROOM", "A103"))
        Assert.NotNull(InDatabase(dir, "ROOM", "B101"))

        ' Abort imports nothing.
        dir = Run(1, "import/" & Config, "Id=""ObjectsToBeDeletedFromDB"" Action=""proceed""", "Id=""ObjectsToBeDeletedFromDB"" Action=""abort""")
        Assert.Equal("There are objects to be deleted from database.", MatchingTests.LoggedError(dir))
        Assert.Null(InDatabase(dir, "ROOM", "B101"))
    End Sub

    <Fact>
    Public Sub AnIdBlockThatCannotChangeIsAliasedOrRegisteredWithItsGuidAndTheInputsGuidBecomesAnAlias()
        ' Room A102 comes with a GUID that neither the database nor TOBIS knows; matched by key, it
        ' is to be registered under the database's GUID, also unknown to TOBIS, with the input's as
        ' alias. Room B101's key holds markup characters.
        Dim dir As String = Run(0, "input/estate.xml", "XMLID=""u2"" GUID=""""", "XMLID=""u2"" GUID=""x102""", _
                               "input/estate.xml", "BETECKNING=""B101""", "BETECKNING=""B&lt;101&amp;""")

        ' Its FI2 block: no change (unknown GUID), no alias (unknown GUID), registered with the GUID;
        ' its database block: no change (none in that domain), registered as alias of the GUID.
        Assert.Equal("A102", InTobis(dir, A102Guid, 1))
        Assert.Equal("A102", InTobis(dir, A102Guid, 2))
        Assert.Equal("x102", Data(dir, "tobis.xml").SelectSingleNode("//Object[@GUID='" & A102Guid & "']/Alias/@GUID").Value)
        ' The database takes the input's GUID, to TOBIS an alias of the same object.
        Assert.Equal("x102", MatchingTests.Value(InDatabase(dir, "ROOM", "A102"), "GUID"))
        Assert.Equal("B<101&", InTobis(dir, MatchingTests.Value(InDatabase(dir, "ROOM", "B<101&"), "GUID"), 2))
    End Sub

    <Fact>
    Public Sub AFailedTobisCallGoesThroughItsActionAndAbortImportsNothing()
        ' The input's GUID of room A102 is another object's in TOBIS: it can't become an alias.
        Dim edits As String() = {"input/estate.xml", "XMLID=""u2"" GUID=""""", "XMLID=""u2"" GUID=""x102""", _
                                 "import/tobis.xml", "</Objects>", "<Object GUID=""x102""/></Objects>"}
        Dim dir As String = Run(1, edits)
        Dim errors As XmlNodeList = MatchingTests.Load(dir, "log.xml").SelectNodes("/Log/Node[@NodeName='Update']/Error")
        Assert.Equal("ChangeGuid", errors(0).Attributes("ID").Value)
        Assert.Equal("GUID 'x102' is registered for another object.", errors(1).InnerText)
        Assert.NotNull(InDatabase(dir, "ROOM", "A103"))

        dir = Run(0, edits.Concat(New String() {"import/" & Config, "Id=""ErrorChangeGuid"" Action=""abort""", "Id=""ErrorChangeGuid"" Action=""proceed"""}).ToArray())
        Assert.Null(Data(dir, "tobis.xml").SelectSingleNode("//Object[@GUID='" & A102Guid & "']/Alias"))
        Assert.Null(InDatabase(dir, "ROOM", "A103"))
    End Sub

End Class
