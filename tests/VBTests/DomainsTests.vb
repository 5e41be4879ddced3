Imports Torvirio.Lanmelix

''' <summary>
''' DomainsNode behind the licence check (Main.Run), on copies of examples/import and examples/input:
''' import/TDXMXMLConf-domains.xml runs InputNode then DomainsNode over input/estate.xml against the
''' TOBIS stand-in, started here on a free port with the copy of import/tobis.xml.
''' </summary>
Public Class DomainsTests

    ''' <summary>
    ''' GUIDs that input/estate.xml gives the estate and room A101; the log messages and action
    ''' entries asserted below quote them.
    ''' </summary>
    Private Const EstateGuid As String = "d5d9dc60-010d-41e2-8f94-9f9ce867b2b4"
    Private Const RoomGuid As String = "4a31654f-b158-4150-b01e-33928de6f91c"

    ' Copies the examples with the edits (see MatchingTests.CopyExamples) and runs
    ' TDXMXMLConf-domains.xml there (see RunWithTobis); returns the copy's folder.
    Private Shared Function Run(ByVal expected As Integer, ByVal serve As Boolean, ByVal ParamArray edits() As String) As String
        ' Each edit is a triple of entries, a path under the copy, the text to find and its
        ' replacement, as InTobis and Configured build them.
        Dim dir As String = MatchingTests.CopyExamples(edits)
        RunWithTobis(dir, "TDXMXMLConf-domains.xml", expected, serve)
        Return dir
    End Function

    ' Serves the copy's tobis.xml on a free port (or, without serve, leaves that port closed), points
    ' the configuration at it and runs it, expecting the run's result.
    Friend Shared Sub RunWithTobis(ByVal dir As String, ByVal config As String, ByVal expected As Integer, ByVal serve As Boolean)
        Dim server As New TobisStandIn.TobisServer()
        ' Port 0 lets the server take a free port, read back from Port. Without serve it is
        ' stopped at once, so the configuration points at a port nobody listens on and the run
        ' cannot reach TOBIS.
        server.Start(0, Path.Combine(dir, "import", "tobis.xml"))
        If Not serve Then server.Stop()
        Try
            Dim file As String = Path.Combine(dir, "import", config)
            IO.File.WriteAllText(file, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(file), "127\.0\.0\.1:\d+", "127.0.0.1:" & server.Port))
            Assert.Equal(expected, MatchingTests.Run(dir, config))
        Finally
            ' Only a served server is stopped here; the other was stopped before the run.
            If serve Then server.Stop()
        End Try
    End Sub

    ' The edits that add an object to TOBIS: its GUID and one ID block (domain and class ids of
    ' tobis.xml, field, value).
    Private Shared Function InTobis(ByVal guid As String, ByVal domain As Integer, ByVal cls As Integer, ByVal field As String, ByVal value As String) As String()
        ' The object goes just before the closing </Objects> tag, so it becomes the last one. For
        ' example InTobis("t101", 1, 3, "BETECKNING", "A101") adds object t101 with one block in
        ' domain 1, class 3, whose BETECKNING is A101.
        Return New String() {"import/tobis.xml", "</Objects>", String.Format("<Object GUID=""{0}""><IDBlock Domain=""{1}"" Class=""{2}""><Property Name=""{3}"" Value=""{4}""/></IDBlock></Object></Objects>", guid, domain, cls, field, value)}
    End Function

    ' The edits that configure the action of an event instead of the example's.
    Private Shared Function Configured(ByVal eventId As String, ByVal act As String, ByVal ParamArray edits() As String) As String()
        ' The example's configuration is read from Examples.Folder, not from the copy, to find the
        ' event's exact Id/Action text; that text and its replacement are appended as one more
        ' triple after the given edits.
        Dim config As String = File.ReadAllText(Path.Combine(Examples.Folder, "import", "TDXMXMLConf-domains.xml"))
        Dim example As String = Text.RegularExpressions.Regex.Match(config, "Id=""" & eventId & """ Action=""\w+""").Value
        Return edits.Concat(New String() {"import/TDXMXMLConf-domains.xml", example, "Id=""" & eventId & """ Action=""" & act & """"}).ToArray()
    End Function

    Private Shared Function Output(ByVal dir As String) As XmlDocument
        Return MatchingTests.Load(dir, "result.xml")
    End Function

    ' The TOBISActions entry of the object with that XMLID.
    Private Shared Function Actions(ByVal dir As String, ByVal xmlId As String) As XmlElement
        ' Nothing when the object has no entry, which the tests use to check that nothing is
        ' listed for TOBIS.
        Return CType(Output(dir).SelectSingleNode("/LANMELIXNodeInput/TOBISActions/Object[@XMLID='" & xmlId & "']"), XmlElement)
    End Function

    ' The value of the field in an ID block of that domain of the action.
    Private Shared Function Block(ByVal action As XmlElement, ByVal domain As String, ByVal field As String) As String
        Return action.SelectSingleNode("IDBlock[@DomainName='" & domain & "']/Property[@Name='" & field & "']/@Value").Value
    End Function

    Private Shared Function Logged(ByVal dir As String, ByVal kind As String, ByVal id As String) As XmlNodeList
        ' Messages of one kind, such as Warning or Info, with that ID, written under the Domains
        ' node of log.xml.
        Return MatchingTests.Load(dir, "log.xml").SelectNodes("/Log/Node[@NodeName='Domains']/" & kind & "[@ID='" & id & "']")
    End Function

    <Fact>
    Public Sub TheExampleChecksEachObjectInTobisConvertsItIntoTheDatabasesNamesAndListsWhatTobisLacks()
        ' The unedited example with TOBIS served must end with 0.
        Dim dir As String = Run(0, True)

        Dim root As XmlElement = CType(Output(dir).SelectSingleNode("/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/Hierarchies/Hierarchy[@Name='Estates']/HObject[@Class='Root']"), XmlElement)
        ' The estate, known to TOBIS by its GUID in both domains, is registered and needs nothing.
        Dim estate As XmlElement = CType(root.SelectSingleNode("HObject[@Class='ESTATE']"), XmlElement)
        Assert.Equal("reg", estate.GetAttribute("TStat"))
        ' The database class's attributes, in the order the output writes them.
        Assert.Equal(New String() {"XMLID", "ESTATEID", "GUID", "NAME"}, estate.SelectNodes("ObjectAttr/@Name").Cast(Of XmlAttribute).Select(Function(a) a.Value).ToArray())
        Assert.Equal("Kvarnen 1", MatchingTests.Value(estate, "ESTATEID"))
        Assert.Null(Actions(dir, "1"))
        ' Building A, known by its FI2 ID block, takes TOBIS's GUID; its database block is new.
        Dim building As XmlElement = CType(estate.SelectSingleNode("HObject[@Class='BUILDING']"), XmlElement)
        Assert.Equal("8047913e-22f9-40f1-ab0a-38a72cb91764", MatchingTests.Value(building, "GUID"))
        Assert.Equal("not", building.GetAttribute("TStat"))
        Assert.Single(Logged(dir, "Warning", "GuidFixed"))
        Dim action As XmlElement = Actions(dir, "2")
        Assert.Equal("8047913e-22f9-40f1-ab0a-38a72cb91764", action.GetAttribute("GUID"))
        ' The one block listed is the database's, marked as output and not as a fix; the FI2 block
        ' TOBIS already holds is not listed.
        Assert.Equal("A", action.SelectSingleNode("IDBlock[@ObjectClassName='BLD'][@DomainName='Estates'][@Output='1'][not(@Fix)]/Property[@Name='BUILDINGID']/@Value").Value)
        Assert.Single(action.SelectNodes("IDBlock"))
        ' Room A101's GUID and the other objects are unknown: both their blocks are listed.
        Dim room As XmlElement = CType(building.SelectSingleNode("HObject[@Class='ROOM']"), XmlElement)
        Assert.Equal("not", room.GetAttribute("TStat"))
        Assert.Equal("24.5", MatchingTests.Value(room, "AREA"))
        Assert.Equal(RoomGuid, Actions(dir, "3").GetAttribute("GUID"))
        Assert.Equal("A101", Block(Actions(dir, "3"), "FI2", "BETECKNING"))
        Assert.Equal("A101", Block(Actions(dir, "3"), "Estates", "ROOMID"))
        Assert.False(Actions(dir, "6").HasAttribute("GUID"))
        ' Object 6 gets no GUID, and its block without Output names the class UTRY.
        Assert.Equal("UTRY", Actions(dir, "6").SelectSingleNode("IDBlock[not(@Output)]/@ObjectClassName").Value)
        ' Five objects are listed for TOBIS, while all six objects under the root get a TStat.
        Assert.Equal(5, Output(dir).SelectNodes("//TOBISActions/Object").Count)
        Assert.Equal(6, root.SelectNodes(".//HObject[@TStat]").Count)
    End Sub

    <Fact>
    Public Sub WithTobisDownOrLackingADomainTheRunEndsWithTheNodesError()
        ' With the port closed the node's error ends the run with 1, and no result.xml is written.
        Dim dir As String = Run(1, False)
        Assert.StartsWith("Cannot communicate with TOBIS server.", MatchingTests.LoggedError(dir))
        Assert.False(File.Exists(Path.Combine(dir, "input", "result.xml")))

        ' Renaming the domain Estates in tobis.xml leaves TOBIS without it; the logged error
        ' quotes the server's result_code.
        dir = Run(1, True, "import/tobis.xml", "Name=""Estates""", "Name=""Other""")
        Assert.Contains("result_code=2", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub WithTobisOffOrWithoutObjectUpdatesTheObjectsAreConvertedWithoutActions()
        ' TOBIS off: nothing is checked, nothing listed.
        Dim dir As String = Run(0, False, "import/TDXMXMLConf-domains.xml", "Available=""1""", "Available=""0""")
        ' With Available set to 0 the closed port is never contacted: the run ends with 0 and all
        ' six objects get TStat unk.
        Dim result As XmlDocument = Output(dir)
        Assert.Equal(6, result.SelectNodes("//HObject[@TStat='unk']").Count)
        Assert.Equal("", MatchingTests.Value(MatchingTests.Find(result, "A"), "GUID"))
        Assert.Null(result.SelectSingleNode("//TOBISActions"))

        ' With UpdateObjects set to 0 TOBIS is still asked, so the estate is registered, but no
        ' action list is written.
        dir = Run(0, True, "import/TDXMXMLConf-domains.xml", "UpdateObjects=""1""", "UpdateObjects=""0""")
        Assert.Equal("reg", MatchingTests.Find(Output(dir), "Kvarnen 1").GetAttribute("TStat"))
        Assert.Null(Output(dir).SelectSingleNode("//TOBISActions"))
    End Sub

    <Fact>
    Public Sub AGuidTobisDoesNotKnowForAnIdBlockItKnowsGoesThroughTheErrGuidAction()
        ' TOBIS now knows room A101's FI2 block under GUID t101, while the input gives the room
        ' RoomGuid.
        Dim known As String() = InTobis("t101", 1, 3, "BETECKNING", "A101")
        ' abort ends the run with 1 and logs the XML's GUID and the domain of the block TOBIS
        ' knows.
        Dim dir As String = Run(1, True, Configured("evErrGuid", "abort", known))
        Assert.Equal("GUID supplied in XML ('" & RoomGuid & "') is not registered, but ID block for this object is [domain: 'FI2'].", MatchingTests.LoggedError(dir))
        ' Asking, with no one to ask in batch, aborts.
        dir = Run(1, True, Configured("evErrGuid", "ask", known))
        Assert.StartsWith("GUID supplied in XML", MatchingTests.LoggedError(dir))

        ' skip leaves the room out of both the output and the action list; the run ends with 0.
        dir = Run(0, True, Configured("evErrGuid", "skip", known))
        Assert.Null(MatchingTests.Find(Output(dir), "A101"))
        Assert.Null(Actions(dir, "3"))

        ' Fixed in the XML: TOBIS's GUID; only the database's block is left to register.
        dir = Run(0, True, Configured("evErrGuid", "fixxml", known))
        ' fixxml puts TOBIS's GUID into the output and the action; the FI2 block is already
        ' registered, so only the Estates block is listed.
        Assert.Equal("t101", MatchingTests.Value(MatchingTests.Find(Output(dir), "A101"), "GUID"))
        Assert.Equal("t101", Actions(dir, "3").GetAttribute("GUID"))
        Assert.Equal("Estates", Actions(dir, "3").SelectSingleNode("IDBlock/@DomainName").Value)
        Assert.Single(Actions(dir, "3").SelectNodes("IDBlock"))

        ' Fixed in TOBIS: the XML's GUID is to become an alias of TOBIS's.
        dir = Run(0, True, Configured("evErrGuid", "fixtobis", known))
        Assert.Equal("t101", MatchingTests.Value(MatchingTests.Find(Output(dir), "A101"), "GUID"))
        Dim action As XmlElement = Actions(dir, "3")
        Assert.Equal("t101", action.GetAttribute("GUID"))
        ' fixtobis also outputs t101, but the action keeps the XML's GUID as GUIDAlias and lists
        ' the FI2 block with Fix set.
        Assert.Equal(RoomGuid, action.GetAttribute("GUIDAlias"))
        Assert.Equal("A101", action.SelectSingleNode("IDBlock[@DomainName='FI2'][@Fix='1']/Property/@Value").Value)
        Assert.Single(Logged(dir, "Warning", "TobisFixed"))
    End Sub

    <Fact>
    Public Sub AnIdBlockOtherThanTobisHoldsForTheGuidGoesThroughTheErrIdBlockActionInTheInputAndIsTakenFromTobisInTheOutput()
        ' The edit turns Kvarnen 1 in tobis.xml into Kvarnen 2, so TOBIS's FI2 block for the
        ' estate's GUID no longer matches the input's.
        Dim moved As String() = {"import/tobis.xml", "Value=""Kvarnen 1""", "Value=""Kvarnen 2"""}
        Dim dir As String = Run(1, True, Configured("evErrIdBlock", "abort", moved))
        Assert.Equal("ID block supplied in XML for object with GUID '" & EstateGuid & "' does not match one registered in TOBIS [domain: 'FI2'].", MatchingTests.LoggedError(dir))

        dir = Run(0, True, Configured("evErrIdBlock", "skip", moved))
        ' skip drops the estate, leaving the hierarchy's root with no child, so the objects under
        ' the estate go too.
        Assert.Null(Output(dir).SelectSingleNode("//HObject[@Class='Root']/*"))

        dir = Run(0, True, Configured("evErrIdBlock", "fixxml", moved))
        ' fixxml takes TOBIS's block into the XML: the estate is output as Kvarnen 2, registered,
        ' with one IdBlockFixed warning and no action.
        Assert.Equal("reg", MatchingTests.Find(Output(dir), "Kvarnen 2").GetAttribute("TStat"))
        Assert.Single(Logged(dir, "Warning", "IdBlockFixed"))
        Assert.Null(Actions(dir, "1"))

        ' Fixed in TOBIS: the XML's block is listed to replace TOBIS's.
        dir = Run(0, True, Configured("evErrIdBlock", "fixtobis", moved))
        ' fixtobis keeps the input's Kvarnen 1 and lists it, marked Fix, to replace TOBIS's block
        ' under the estate's GUID.
        Assert.Equal("Kvarnen 1", Actions(dir, "1").SelectSingleNode("IDBlock[@DomainName='FI2'][@Fix='1']/Property/@Value").Value)
        Assert.Equal(EstateGuid, Actions(dir, "1").GetAttribute("GUID"))

        ' In the database's domain TOBIS's block replaces the converted one, whatever the action.
        dir = Run(0, True, Configured("evErrIdBlock", "abort", "import/tobis.xml", "Name=""ESTATEID"" Value=""Kvarnen 1""", "Name=""ESTATEID"" Value=""Kvarnen 2"""))
        ' Changing only ESTATEID, in the database's domain, passes even with abort: the run ends
        ' with 0, the output takes Kvarnen 2 and no IdBlockFixed warning is written.
        Assert.Equal("reg", MatchingTests.Find(Output(dir), "Kvarnen 2").GetAttribute("TStat"))
        Assert.Empty(Logged(dir, "Warning", "IdBlockFixed"))
    End Sub

    <Fact>
    Public Sub AnIdBlockTwiceInAClassGoesThroughTheKeyNonUniqueAction()
        ' Room A102's BETECKNING becomes A101, so two rooms share one FI2 key; with the example's
        ' own action the run ends with 1.
        Dim twice As String() = {"input/estate.xml", "BETECKNING=""A102""", "BETECKNING=""A101"""}
        Dim dir As String = Run(1, True, twice)
        Assert.Equal("Key in object of class 'UTRYMME' is not unique [domain: 'FI2'].", MatchingTests.LoggedError(dir))

        ' The second is skipped.
        dir = Run(0, True, Configured("evKeyNonUnique", "skip", twice))
        ' skip keeps only the first room with that key, the one with XMLID 3.
        Assert.Single(Output(dir).SelectNodes("//HObject[ObjectAttr[@Name='ROOMID'][@Value='A101']]"))
        Assert.Equal("3", MatchingTests.Value(MatchingTests.Find(Output(dir), "A101"), "XMLID"))

        dir = Run(1, True, Configured("evKeyNonUnique", "fixxml", twice))
        ' fixxml is not accepted for this event and ends the run.
        Assert.Equal("Supplied action not valid for 'evKeyNonUnique' event.", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub AnEmptyIdBlockFieldGoesThroughTheNoKeyActionAndLeavesTheObjectsAfterItChecked()
        Dim empty As String() = {"input/estate.xml", "BETECKNING=""A102""", "BETECKNING="""""}
        ' Room A102's key field is emptied; the example's action skips that object, logged once as
        ' ObjectSkipped, and the run ends with 0.
        Dim dir As String = Run(0, True, empty)
        Assert.Null(MatchingTests.Find(Output(dir), "Office"))
        Assert.Single(Logged(dir, "Info", "ObjectSkipped"))
        ' Building B and its room, after the skipped room, are still checked in both domains.
        Assert.Equal("B", Block(Actions(dir, "5"), "FI2", "BETECKNING"))
        Assert.Equal("B101", Block(Actions(dir, "6"), "FI2", "BETECKNING"))

        dir = Run(1, True, Configured("evNoKey", "abort", empty))
        ' abort ends the run with the evNoKey message, and fixtobis is refused for this event.
        Assert.Equal("One of key fields in object of class 'UTRYMME' is empty.", MatchingTests.LoggedError(dir))

        dir = Run(1, True, Configured("evNoKey", "fixtobis", empty))
        Assert.Equal("Supplied action not valid for 'evNoKey' event.", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub AGuidTwiceInTheInputGoesThroughTheGuidNonUniqueAction()
        ' The object with XMLID u2 is given room A101's GUID, which the input has already used.
        Dim twice As String() = {"input/estate.xml", "XMLID=""u2"" GUID=""""", "XMLID=""u2"" GUID=""" & RoomGuid & """"}
        Dim dir As String = Run(1, True, twice)
        Assert.Equal("GUID '" & RoomGuid & "' is not unique - already encountered in this XML.", MatchingTests.LoggedError(dir))

        ' skip leaves out the second object with that GUID.
        dir = Run(0, True, Configured("evGuidNonUnique", "skip", twice))
        Assert.Null(MatchingTests.Find(Output(dir), "Office"))

        ' Cleared in the XML, the second is checked by its ID block.
        dir = Run(0, True, Configured("evGuidNonUnique", "fixxml", twice))
        ' fixxml clears the second GUID, logs GuidCleared once, and the object is then checked by
        ' its FI2 block A102.
        Assert.Equal("", MatchingTests.Value(MatchingTests.Find(Output(dir), "Office"), "GUID"))
        Assert.Single(Logged(dir, "Warning", "GuidCleared"))
        Assert.Equal("A102", Block(Actions(dir, "4"), "FI2", "BETECKNING"))

        dir = Run(1, True, Configured("evGuidNonUnique", "fixtobis", twice))
        Assert.Equal("Supplied action not valid for 'evGuidNonUnique' event.", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub AnXmlIdEmptyOrTwiceAGuidFieldMissingOrAGuidOfAnotherClassEndsTheRun()
        ' The XSL's XMLID value, normally from sup:NextNumber(), is made empty.
        Dim dir As String = Run(1, True, "input/FI2002ToHDoc.xsl", "Value=""{sup:NextNumber()}""", "Value=""""")
        Assert.Equal("XMLID is empty.", MatchingTests.LoggedError(dir))

        ' With local-name() every room gets XMLID UTRYMME, so the second room duplicates the
        ' first.
        dir = Run(1, True, "input/FI2002ToHDoc.xsl", "Value=""{sup:NextNumber()}""", "Value=""{local-name()}""")
        Assert.Equal("Value of attribute 'XMLID' in object of class 'UTRYMME' is duplicated: 'UTRYMME'.", MatchingTests.LoggedError(dir))

        ' Dropping GUID from object bv1 leaves the XML without the GUID field.
        dir = Run(1, True, "input/estate.xml", "XMLID=""bv1"" GUID=""""", "XMLID=""bv1""")
        Assert.Equal("There is no GUID field ('GUID') in XML. Probably because there is an error in DBConfig.", MatchingTests.LoggedError(dir))

        ' TOBIS returns room A101's GUID in class 1 of domain 1, which the error names FAST, not
        ' the room's UTRYMME.
        dir = Run(1, True, InTobis(RoomGuid, 1, 1, "BETECKNING", "Kvarnen 9"))
        Assert.EndsWith("Returned obj. class ('FAST') does not match given obj. class ('UTRYMME')", MatchingTests.LoggedError(dir))
    End Sub

    <Fact>
    Public Sub AnExportConvertsFromTheDatabasesNamesBackIntoFI2s()
        Dim dir As String = Run(0, True)
        Dim config As String = File.ReadAllText(Path.Combine(dir, "import", "TDXMXMLConf-domains.xml"))
        ' The export configuration comes from the copy: the Input node is removed, the FI2 and
        ' database files swap their Input and Output roles, Export Apply=1 goes before Channel and
        ' TOBIS is turned off.
        config = Text.RegularExpressions.Regex.Replace(config, "<Node Name=""Input"".*?</Node>", "", Text.RegularExpressions.RegexOptions.Singleline)
        config = config.Replace("FI2.xml"" Input", "FI2.xml"" Output").Replace("DB.xml"" Output", "DB.xml"" Input").Replace("<Channel", "<Export Apply=""1""/><Channel").Replace("Available=""1""", "Available=""0""")
        File.WriteAllText(Path.Combine(dir, "import", "export.xml"), config)
        ' The import's result.xml becomes the export's input db.xml.
        File.Copy(Path.Combine(dir, "input", "result.xml"), Path.Combine(dir, "input", "db.xml"))

        Assert.Equal(0, MatchingTests.Run(dir, "export.xml", "db.xml"))

        Dim room As XmlElement = MatchingTests.Find(Output(dir), "A101")
        ' The room is back under FI2's class names, UTRYMME inside BYGGNADSVERKET, with FI2's
        ' attributes in FI2's order.
        Assert.Equal("UTRYMME", room.GetAttribute("Class"))
        Assert.Equal("BYGGNADSVERKET", CType(room.ParentNode, XmlElement).GetAttribute("Class"))
        Assert.Equal(New String() {"XMLID", "BETECKNING", "GUID", "NAMN", "AREA"}, room.SelectNodes("ObjectAttr/@Name").Cast(Of XmlAttribute).Select(Function(a) a.Value).ToArray())
    End Sub

End Class
