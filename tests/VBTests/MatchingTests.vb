Imports Torvirio.Lanmelix

''' <summary>
''' MatchingNode behind the licence check (Main.Run), on copies of examples/import and examples/input:
''' import/TDXMXMLConf-match.xml runs InputNode then MatchingNode over input/estate.xml against the
''' database of import/hdoc.xml.
''' </summary>
Public Class MatchingTests

    ' A fresh folder holding import/ and input/ as examples/ has them, changed by the edits (file
    ' under the folder, text, its replacement, ...).
    Friend Shared Function CopyExamples(ByVal ParamArray edits() As String) As String
        ' The edits come in triples (file under the folder, text, replacement).
        ' Examples.CopyExamples asserts that each text is present before replacing it.
        Return Examples.CopyExamples(New String() {"import", "input"}, edits)
    End Function

    ''' <summary>
    ''' The configuration is read from import/ and the input from input/. The result and the log are
    ''' read back from input/ by Load.
    ''' </summary>
    Friend Shared Function Run(ByVal dir As String, Optional ByVal config As String = "TDXMXMLConf-match.xml", Optional ByVal input As String = "estate.xml") As Integer
        Return RunPipeline(Path.Combine(dir, "import", config), Path.Combine(dir, "input", input), Nothing)
    End Function

    ''' <summary>
    ''' Files are read from the input/ folder of the copy, where the run writes its result and log.
    ''' </summary>
    Friend Shared Function Load(ByVal dir As String, ByVal name As String) As XmlDocument
        Return PipelineTests.Load(Path.Combine(dir, "input"), name)
    End Function

    ''' <summary>
    ''' This is the first Error anywhere under Log. It throws if there is none.
    ''' </summary>
    Friend Shared Function LoggedError(ByVal dir As String) As String
        Return Load(dir, "log.xml").SelectSingleNode("/Log//Error").InnerText
    End Function

    ' The object of the result (or a node of it) that has an attribute of that value (a key or GUID).
    Friend Shared Function Find(ByVal result As XmlNode, ByVal value As String) As XmlElement
        ' The search looks for an ObjectAttr of that value on any object at any depth below a
        ' Hierarchy. It returns the first in document order, or Nothing.
        Return CType(result.SelectSingleNode("//Hierarchy//HObject[ObjectAttr[@Value='" & value & "']]"), XmlElement)
    End Function

    ''' <summary>
    ''' This throws if the object lacks an attribute of that name.
    ''' </summary>
    Friend Shared Function Value(ByVal obj As XmlElement, ByVal name As String) As String
        Return obj.SelectSingleNode("ObjectAttr[@Name='" & name & "']/@Value").Value
    End Function

    ' The database's second building, C.
    Private Const BuildingC As String = "<DBObject Type=""BUILDING""><ObjectAttr Name=""BUILDINGID"" Value=""C""/><ObjectAttr Name=""ESTATEID"" Value=""Kvarnen 1""/><ObjectAttr Name=""GUID"" Value=""c""/><ObjectAttr Name=""NAME"" Value=""Shed""/></DBObject>"

    ' The edits that add building C to the database and move the room there, and the BadParent action.
    Private Shared Function InBuildingC(ByVal room As String, ByVal action As String) As String()
        ' The text spans the ROOMID line, a line feed and the indented start of BUILDINGID, so it
        ' matches hdoc.xml only if its layout is exactly this. For A102, Value="A"/> after it
        ' becomes Value="C"/>.
        Dim sRoom As String = "<ObjectAttr Name=""ROOMID"" Value=""" & room & """/>" & vbLf & "      <ObjectAttr Name=""BUILDINGID"" Value="""
        ' There are three triples: insert building C after <Objects>, move the room's BUILDINGID
        ' from A to C, and replace BadParent's abort with the given action.
        Return New String() {"import/hdoc.xml", "<Objects>", "<Objects>" & BuildingC, "import/hdoc.xml", sRoom & "A""/>", sRoom & "C""/>", _
                             "import/TDXMXMLConf-match.xml", "Id=""BadParent"" Action=""abort""", "Id=""BadParent"" Action=""" & action & """"}
    End Function

    <Fact>
    Public Sub TheExampleMatchesEachObjectByGuidOrKeyAndMarksItAddedUpdatedUnchangedOrDeleted()
        Dim dir As String = CopyExamples()

        Assert.Equal(0, Run(dir))

        Dim result As XmlDocument = Load(dir, "result.xml")
        Dim root As XmlElement = CType(result.SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Hierarchies/Hierarchy[@Name='Estates']/HObject[@Class='Root']"), XmlElement)
        Assert.Equal("Estates", root.GetAttribute("DisplayName"))
        ' The estate by its GUID, building A by its key: unchanged, with the database's GUID.
        Dim estate As XmlElement = Find(result, "Kvarnen 1")
        ' Assert.Same shows that the estate found by key is the root's direct ESTATE child, and
        ' that it carries Status unc and Sel 1.
        Assert.Same(estate, root.SelectSingleNode("HObject[@Class='ESTATE'][@Status='unc'][@Sel='1']"))
        Dim building As XmlElement = Find(result, "A")
        Assert.Equal("unc", building.GetAttribute("Status"))
        Assert.Equal("8047913e-22f9-40f1-ab0a-38a72cb91764", Value(building, "GUID"))
        ' Room A101 by its GUID under A, renamed: updated with the input's name. Room A102 by key:
        ' unchanged, with the database's values.
        Assert.Equal("upd", Find(result, "A101").GetAttribute("Status"))
        Assert.Equal("Hall", Value(Find(result, "A101"), "NAME"))
        Assert.Equal("unc", Find(result, "A102").GetAttribute("Status"))
        Assert.Equal("18.0", Value(Find(result, "A102"), "AREA"))
        Assert.Equal("ea15c3ab-67b0-4f8b-8912-10c633224ed6", Value(Find(result, "A102"), "GUID"))
        ' The database's room A103, which the input lacks, is deleted under A.
        Dim deleted As XmlElement = Find(result, "A103")
        Assert.Same(building, deleted.ParentNode)
        Assert.Equal("del", deleted.GetAttribute("Status"))
        ' The deleted object gets a generated XMLID. It has this shape when no class is named,
        ' compare 1_ESTATE_del_0 when ESTATE is the tracked class.
        Assert.Equal("2_del_0", Value(deleted, "XMLID"))
        ' Building B and its room are new.
        Assert.Equal("add", Find(result, "B").GetAttribute("Status"))
        Assert.Equal("add", Find(result, "B101").GetAttribute("Status"))
        ' There are eight objects: Root, the estate, A with A101, A102 and A103, and B with B101.
        Assert.Equal(8, result.SelectNodes("//Hierarchy//HObject").Count)
        Assert.NotNull(Load(dir, "log.xml").SelectSingleNode("/Log/Node[@NodeName='Match']"))
    End Sub

    <Fact>
    Public Sub AWrongDatabasePasswordOrAFieldTheDatabaseLacksEndsTheRunWithTheNodesError()
        ' Each case starts from a fresh copy, so only its own edit is in effect.
        Dim dir As String = CopyExamples("import/hdoc.ini", "Password=hdoc", "Password=wrong")
        Assert.Equal(1, Run(dir))
        Assert.StartsWith("Cannot open database: user name 'lanmelix'", LoggedError(dir))
        Assert.False(File.Exists(Path.Combine(dir, "input", "result.xml")))

        ' AREA is mapped to a SIZE field that the ROOM class does not have.
        dir = CopyExamples("import/CrossDomainInfo.xml", "FI2Field=""AREA"" DBField=""AREA""", "FI2Field=""AREA"" DBField=""SIZE""")
        Assert.Equal(1, Run(dir))
        Assert.Equal("Field 'SIZE' in ObjectClass 'ROOM' from DBConfig does not exist in HDocDB.", LoggedError(dir))

        ' A mapping for a document type, PLAN, that the database lacks.
        dir = CopyExamples("import/CrossDomainInfo.xml", "</Objects>", "</Objects><Documents><Document DocType=""PLAN""><Attrib FI2Field=""SCALE"" DBField=""SCALE""/></Document></Documents>")
        Assert.Equal(1, Run(dir))
        Assert.Equal("There is no Document Type 'PLAN' in HDocDB.", LoggedError(dir))
    End Sub

    <Fact>
    Public Sub WithoutObjectUpdatesAMatchedObjectStaysUnchangedAndTakesTheDatabasesValues()
        Dim dir As String = CopyExamples("import/TDXMXMLConf-match.xml", "UpdateObjects=""1""", "UpdateObjects=""0""")

        Assert.Equal(0, Run(dir))

        Dim room As XmlElement = Find(Load(dir, "result.xml"), "A101")
        Assert.Equal("unc", room.GetAttribute("Status"))
        ' The database's name, Entrance hall, wins over the input's Hall.
        Assert.Equal("Entrance hall", Value(room, "NAME"))
    End Sub

    <Fact>
    Public Sub DeletionTrackedOnTheTopClassMarksTheDatabasesOtherEstatesDeletedUnderRoot()
        ' Deletion is tracked from ESTATE, and the database gains a second estate, Kvarnen 2, that
        ' the input lacks.
        Dim dir As String = CopyExamples("import/TDXMXMLConf-match.xml", "ToBeDeletedRootClass=""ROOM""", "ToBeDeletedRootClass=""ESTATE""", _
            "import/hdoc.xml", "<Objects>", "<Objects><DBObject Type=""ESTATE""><ObjectAttr Name=""ESTATEID"" Value=""Kvarnen 2""/><ObjectAttr Name=""GUID"" Value=""e2""/><ObjectAttr Name=""NAME"" Value=""Bakery""/></DBObject>")

        Assert.Equal(0, Run(dir))

        Dim result As XmlDocument = Load(dir, "result.xml")
        Dim deleted As XmlElement = Find(result, "Kvarnen 2")
        Assert.Equal("del", deleted.GetAttribute("Status"))
        Assert.Equal("Root", CType(deleted.ParentNode, XmlElement).GetAttribute("Class"))
        ' With a class named as the tracked root, its name appears in the generated XMLID.
        Assert.Equal("1_ESTATE_del_0", Value(deleted, "XMLID"))
        ' Only the top class is tracked now: room A103 stays out.
        Assert.Null(Find(result, "A103"))
    End Sub

    <Fact>
    Public Sub AnObjectFoundUnderAnotherParentByKeyWithoutTheForeignKeyOrByGuidGoesThroughTheBadParentAction()
        Dim dir As String = CopyExamples(InBuildingC("A102", "abort"))
        Assert.Equal(1, Run(dir))
        ' Under abort, the BadParent case ends the run with exit code 1.
        Assert.StartsWith("Key for object with GUID '' was found in HyperDoc database", LoggedError(dir))

        ' Reparenting keeps the match and records the room's move under the input's building.
        dir = CopyExamples(InBuildingC("A102", "fixdb"))
        Assert.Equal(0, Run(dir))
        Dim result As XmlDocument = Load(dir, "result.xml")
        Assert.Equal("unc", Find(result, "A102").GetAttribute("Status"))
        ' The moved database room shows up under ObjectTypes marked upd, with its BUILDINGID set
        ' back to the input's A.
        Dim moved As XmlElement = CType(result.SelectSingleNode("//HDocDatabase/ObjectTypes/ObjectType[@Name='ROOM']/DBObject[@Status='upd']"), XmlElement)
        Assert.Equal("A102", Value(moved, "ROOMID"))
        Assert.Equal("A", Value(moved, "BUILDINGID"))

        ' Found by its GUID in building C, room A101 is skipped with what is below it.
        dir = CopyExamples(InBuildingC("A101", "skip"))
        Assert.Equal(0, Run(dir))
        ' The skip action leaves A101 out of the result.
        Assert.Null(Find(Load(dir, "result.xml"), "A101"))
    End Sub

    <Fact>
    Public Sub AGuidOrKeyTheDatabaseHoldsTwiceEndsTheRunOrSkipsTheObject()
        ' Another database object is given room A101's GUID, so the database holds that GUID
        ' twice.
        Dim dir As String = CopyExamples("import/hdoc.xml", "6fb9b417-2700-4a25-a901-70be77e2d595", "4a31654f-b158-4150-b01e-33928de6f91c")
        Assert.Equal(1, Run(dir))
        Assert.Equal("More than one object with GUID '4a31654f-b158-4150-b01e-33928de6f91c' found in HyperDoc database.", LoggedError(dir))

        ' Building C is renamed A, so key A appears twice, and DuplicatedKeysInDB is set to skip
        ' instead of abort.
        dir = CopyExamples("import/hdoc.xml", "<Objects>", "<Objects>" & BuildingC.Replace("""C""", """A"""), _
                           "import/TDXMXMLConf-match.xml", "Id=""DuplicatedKeysInDB"" Action=""abort""", "Id=""DuplicatedKeysInDB"" Action=""skip""")
        Assert.Equal(0, Run(dir))
        Dim result As XmlDocument = Load(dir, "result.xml")
        ' Building A is skipped together with its rooms, while B is still added.
        Assert.Null(Find(result, "A"))
        Assert.Null(Find(result, "A101"))
        Assert.Equal("add", Find(result, "B").GetAttribute("Status"))
    End Sub

    <Fact>
    Public Sub ARegisteredObjectWhoseKeyDiffersFromTheDatabasesTakesItAndQueuesItsIdBlockForTobis()
        ' The database key A101 becomes A-101, and the transform marks ROOM objects with TStat
        ' reg.
        Dim dir As String = CopyExamples("import/hdoc.xml", "Value=""A101""", "Value=""A-101""", _
                                         "import/FI2002ToDB.xsl", "<HObject Class=""ROOM"">", "<HObject Class=""ROOM"" TStat=""reg"">")

        Assert.Equal(0, Run(dir))

        Dim result As XmlDocument = Load(dir, "result.xml")
        ' Found by GUID, the room takes the database's key A-101.
        Assert.Equal("A-101", Value(Find(result, "4a31654f-b158-4150-b01e-33928de6f91c"), "ROOMID"))
        Dim action As XmlElement = CType(result.SelectSingleNode("/LANMELIXNodeInput/TOBISActions/Object[@GUID='4a31654f-b158-4150-b01e-33928de6f91c']"), XmlElement)
        Assert.Equal("3", action.GetAttribute("XMLID"))
        ' The queued IDBlock must carry all four of these attributes, and the database key as its
        ' ROOMID.
        Dim block As XmlElement = CType(action.SelectSingleNode("IDBlock[@ObjectClassName='RM'][@DomainName='Estates'][@Output='1'][@Fix='1']"), XmlElement)
        Assert.Equal("A-101", block.SelectSingleNode("Property[@Name='ROOMID']/@Value").Value)
    End Sub

    <Fact>
    Public Sub ADatabaseObjectWhoseKeyAnotherInputObjectCarriesLeavesTheObjectFoundByGuidNew()
        ' That key, A102, holds an apostrophe.
        Dim dir As String = CopyExamples("import/hdoc.xml", "4a31654f-b158-4150-b01e-33928de6f91c", "x", _
                                         "import/hdoc.xml", "ea15c3ab-67b0-4f8b-8912-10c633224ed6", "4a31654f-b158-4150-b01e-33928de6f91c", _
                                         "import/hdoc.xml", "Value=""A102""", "Value=""A'102""", "input/estate.xml", "BETECKNING=""A102""", "BETECKNING=""A'102""")

        ' After the swaps, A101 in the database has GUID x, and A'102 has GUID
        ' 4a31654f-b158-4150-b01e-33928de6f91c. The input's Hall (A101) finds A'102 by that GUID,
        ' but the input's Office carries the key A'102. So Hall stays new (add), Office matches by
        ' key (unc), and the database's A101, Entrance hall, is deleted.
        Assert.Equal(0, Run(dir))

        Dim result As XmlDocument = Load(dir, "result.xml")
        Assert.Equal("add", Find(result, "Hall").GetAttribute("Status"))
        Assert.Equal("unc", Find(result, "Office").GetAttribute("Status"))
        Assert.Equal("del", Find(result, "Entrance hall").GetAttribute("Status"))
    End Sub

    <Fact>
    Public Sub ExtraMatchFieldsMatchOneObjectAndLeaveSeveralToTheAskMatchObjHandler()
        Dim extraFields As String() = {"import/hdoc.xml", "Value=""A102""", "Value=""A-102""", _
            "import/TDXMXMLConf-match.xml", "<Actions>", "<ExtraMatchFields Apply=""1""><Object Class=""ROOM""><ObjectAttr Name=""NAME""/></Object></ExtraMatchFields><Actions>"}
        Dim dir As String = CopyExamples(extraFields)
        Assert.Equal(0, Run(dir))
        ' Room A102 matched by its name takes the database's key.
        Dim room As XmlElement = Find(Load(dir, "result.xml"), "Office")
        Assert.Equal("unc", room.GetAttribute("Status"))
        ' Matched on NAME, the room takes the database key A-102 over its own.
        Assert.Equal("A-102", Value(room, "ROOMID"))
        Assert.NotNull(Load(dir, "log.xml").SelectSingleNode("/Log//Info[@ID='MatchByFields']"))

        ' Two offices: with no handler, as in batch, the run ends.
        dir = CopyExamples(extraFields.Concat(New String() {"import/hdoc.xml", "Value=""Kitchen""", "Value=""Office"""}).ToArray())
        ' Renaming the database's Kitchen to Office gives two candidates for the name. With no
        ' handler attached, as in batch, the run ends.
        Assert.Equal(1, Run(dir))
        Assert.Equal("Matching by fields other than GUID. Object Class: ROOM. Object XMLID: 4. More than one object found in HyperDoc database.", LoggedError(dir))

        ' The nodes as the start joins them, with a handler (as the match screen's) that picks A103.
        Dim config As New XmlDocument()
        ' The configuration's $(IMPORT) placeholders are replaced with the copy's import folder
        ' before loading.
        config.LoadXml(File.ReadAllText(Path.Combine(dir, "import", "TDXMXMLConf-match.xml")).Replace("$(IMPORT)", Path.Combine(dir, "import")))
        Dim context As New XmlDocument()
        context.LoadXml("<ApplicationEnvironment><Properties/><Args/></ApplicationEnvironment>")
        Dim input As New InputNode()
        Dim match As New MatchingNode()
        ' Both nodes get a logger and the context before InitConfig reads their configuration.
        For Each node As Base.ProcessingNode In New Base.ProcessingNode() {input, match}
            node.InitLogger(New Base.NullLog())
            node.ContextElement = context.DocumentElement
        Next
        input.InitConfig(CType(config.SelectSingleNode("//Node[@Name='Input']"), XmlElement))
        match.InitConfig(CType(config.SelectSingleNode("//Node[@Name='Match']"), XmlElement))
        ' The handler sets match.Hobject only for the candidate whose database ROOMID is A103. Any
        ' other candidate leaves it untouched.
        AddHandler match.AskMatchObj, Sub(sender As Object, e As AskMatchedObjectEventArgs)
                                          For Each found As DalriLio.HObject In e.ObjectsFoundInHdocDB
                                              If CStr(found.GetDBObject().GetAttribCurrVal("ROOMID")) = "A103" Then match.Hobject = found
                                          Next
                                      End Sub
        ' The input node's output is chained to the match node. Start runs the chain, and
        ' GetOutput with DoNotStart reads the result without starting again.
        input.SetOutput(match)
        input.SetInput(Load(dir, "estate.xml").DocumentElement, Base.ProcessingNode.StartMode.Start)
        Dim output As XmlElement = match.GetOutput(Base.ProcessingNode.StartMode.DoNotStart)
        ' XMLID 4 is the input room that the error above reported as having more than one
        ' candidate.
        room = CType(output.SelectSingleNode("//HObject[ObjectAttr[@Name='XMLID'][@Value='4']]"), XmlElement)
        Assert.Equal("A103", Value(room, "ROOMID"))
        Assert.Equal("upd", room.GetAttribute("Status"))
        ' The database room A-102 is no longer matched by any input room, so it is deleted.
        Assert.Equal("del", Find(output.OwnerDocument, "A-102").GetAttribute("Status"))
        ' The match node is disposed only when every assertion has passed.
        match.Dispose()
    End Sub

End Class
