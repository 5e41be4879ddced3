Imports Torvirio.Lanmelix
Imports Torvirio.Lanmelix.Base

''' <summary>
''' The rules of the base library that the pipeline's jobs rest on.
''' </summary>
Public Class BaseTests

    ''' <summary>
    ''' Parses the markup into a new XmlDocument and returns its root element; the macro test takes
    ''' OwnerDocument to get the document itself.
    ''' </summary>
    Private Shared Function Element(ByVal xml As String) As XmlElement
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Return doc.DocumentElement
    End Function

    ''' <summary>
    ''' Macro values may use predefined macros and macros defined before them. Root becomes /in/data
    ''' from PredefinedMacroInputDir, then XSL's text $(ROOT)/x.xsl becomes /in/data/x.xsl. The
    ''' references $(ROOT) and $(xsl) resolve although their case differs from Root and XSL, and a
    ''' backslash before $( keeps the reference as literal text without the backslash.
    ''' </summary>
    <Fact>
    Public Sub ConfigMacrosExpandInTheNodesWithPredefinedEarlierAndEscapedMacros()
        Dim config As XmlDocument = Element( _
            "<TDXMPPConfiguration><TDXMPPConfig><ConfigMacros>" & _
            "<Macro Name='Root' Value='$(PredefinedMacroInputDir)/data'/><Macro Name='XSL'>$(ROOT)/x.xsl</Macro>" & _
            "</ConfigMacros></TDXMPPConfig>" & _
            "<Nodes><Node XSL='$(xsl)'>\$(ROOT) is $(Root)</Node></Nodes></TDXMPPConfiguration>").OwnerDocument
        Dim predefined As New Hashtable()
        predefined.Add("PredefinedMacroInputDir", "/in")

        ' ResolveMacros returns the resolved table and also rewrites the configuration's
        ' attributes and text in place, which is why the next asserts read the nodes themselves.
        Dim macros As Hashtable = ConfigMacros.ResolveMacros(config, predefined)

        Assert.Equal("/in/data/x.xsl", macros("XSL"))
        Assert.Equal("/in/data/x.xsl", config.SelectSingleNode("//Node/@XSL").Value)
        Assert.Equal("$(ROOT) is /in/data", config.SelectSingleNode("//Node").InnerText)
        ' A reference to an undefined macro makes the one-argument overload throw
        ' LanmelixException.
        config.SelectSingleNode("//Node").InnerText = "$(MISSING)"
        Assert.Throws(Of LanmelixException)(Function() ConfigMacros.ResolveMacros(config))
    End Sub

    <Fact>
    Public Sub ClassInfoLoadsItsClassesAndRefusesATobisClassWithoutGlobalIdField()
        ' NewDir gives a fresh folder and WriteConfig writes the example configuration into it,
        ' including the ci.xml read below.
        Dim dir As String = StatGenTests.NewDir()
        StatGenTests.WriteConfig(dir)

        Dim classes As New ClassInfoCollection(Misc.SafeLoadXml(Path.Combine(dir, "ci.xml")).DocumentElement)

        Assert.Equal("DOM", classes.TobisDomain)
        Assert.Equal("RNAME", classes("ROOM").DescriptionFieldName)
        Assert.Equal("ROOM", classes("ROOM").ClassDescription)
        Assert.Equal("..", classes("ROOM").IdBlockFields("BNO"))
        ' A class that names a TOBISClassName must also name a GlobalIDFieldName; an empty element
        ' counts as none, and the constructor throws.
        Dim ex As LanmelixException = Assert.Throws(Of LanmelixException)(Function() New ClassInfoCollection(Element( _
            "<ClassInfos TOBISDomain='DOM'><ClassInfo><ClassName>ROOM</ClassName><TOBISClassName>RM</TOBISClassName>" & _
            "<GlobalIDFieldName/><DescrFieldName>RNAME</DescrFieldName></ClassInfo></ClassInfos>")))
        Assert.Contains("'TOBISClassName' requires 'GlobalIDFieldName'", ex.Message)
    End Sub

    <Fact>
    Public Sub CrossDomainInfoMapsClassesAndAttributesAndRefusesAnUnknownProcessClass()
        Dim dir As String = StatGenTests.NewDir()
        StatGenTests.WriteConfig(dir)

        Dim conversion As New DBConvertedInfo(Misc.SafeLoadXml(Path.Combine(dir, "dbconv.xml")).DocumentElement)

        ' Lookups go both ways: FI2's Room and Name give the database's RNAME, and the database's
        ' BUILDING and NAME give FI2's Name. GetParent climbs from ROOM to BUILDING.
        Assert.Equal("BUILDING", conversion.GetParent(conversion.GetDBConvertedClassByOutputName("ROOM")).OutputClassName)
        Assert.Equal("RNAME", conversion.GetOutputObjectAttributeName("Room", "Name").ObjectAttributeName)
        Assert.Equal("Name", conversion.GetInputObjectAttributeName("BUILDING", "NAME").ObjectAttributeName)
        ' A Process element whose Class names no configured class makes the constructor throw,
        ' quoting that name.
        Dim ex As LanmelixException = Assert.Throws(Of LanmelixException)(Function() New DBConvertedInfo(Element( _
            "<TDXMDBConfig xmlns='http://schemas.example/LANMELIX/TDXMDBConfig_1.xsd'><Objects>" & _
            "<Object FI2Object='Room' DBObject='ROOM'><Process Class='Kitchen'/></Object></Objects></TDXMDBConfig>")))
        Assert.Contains("'Kitchen' not found", ex.Message)
    End Sub

    <Fact>
    Public Sub ConfigValidationPassesTheConfigAndItsFilesAndRefusesAFileInAnotherNamespace()
        Dim dir As String = StatGenTests.NewDir()
        Dim conf As String = StatGenTests.WriteConfig(dir)
        Dim config As XmlDocument = Misc.SafeLoadXml(conf)
        ConfigMacros.ResolveMacros(config)

        Assert.True(Misc.ValidateXmlConfigFile(conf).Result)
        Assert.Equal(ValidateConfigFilesResult.ValidationOk, Misc.ValidateConfigFiles(config).Result)
        ' A dbconv.xml whose root is in another namespace makes ValidateConfigFiles throw rather
        ' than return a result.
        StatGenTests.WriteFile(dir, "dbconv.xml", "<TDXMDBConfig xmlns='urn:other'/>")
        Assert.Throws(Of LanmelixException)(Function() Misc.ValidateConfigFiles(config))
    End Sub

    <Fact>
    Public Sub MiniCryptDecryptsWhatItEncrypted()
        Dim secret As String = MiniCrypt.Encrypt("pa$$word")

        Assert.NotEqual("pa$$word", secret)
        Assert.Equal("pa$$word", MiniCrypt.Decrypt(secret))
    End Sub

    <Fact>
    Public Sub ActionDispatcherGivesConfiguredAskedAndRememberedActions()
        Dim actions As New ActionDispatcher()
        ' Init reads each Event's Id and Action: 'Fix' yields FixXml and 'skip' yields Skip, while
        ' 'ask' leaves the choice to ActionAsk handlers.
        actions.Init(Element("<Actions><Event Id='evNoKey' Action='Fix'/><Event Id='evGuid' Action='skip'/><Event Id='evAsk' Action='ask'/></Actions>"))
        Dim asked As Integer = 0
        ' The handler answers through the dispatcher itself; with ApplyForAll set, LastAction is
        ' remembered for later asks.
        AddHandler actions.ActionAsk, Sub(sender As Object, e As ActionAskEventArgs)
                                          asked += 1
                                          actions.LastAction = ActionDispatcher.Action.FixTobis
                                          actions.ApplyForAll = True
                                      End Sub

        Assert.Equal(ActionDispatcher.Action.FixXml, actions("evNoKey"))
        Assert.Equal(ActionDispatcher.Action.Skip, actions("evGuid"))
        ' An event id that is not configured yields Abort.
        Assert.Equal(ActionDispatcher.Action.Abort, actions("evUnknown"))
        Assert.Equal(ActionDispatcher.Action.FixTobis, actions("evAsk"))
        ' The second lookup returns the remembered answer without raising ActionAsk, so asked
        ' stays 1.
        Assert.Equal(ActionDispatcher.Action.FixTobis, actions("evAsk"))
        Assert.Equal(1, asked)
        ' Reset forgets the remembered answer, so evAsk raises ActionAsk again and asked becomes
        ' 2.
        actions.Reset()
        Assert.Equal(ActionDispatcher.Action.FixTobis, actions("evAsk"))
        Assert.Equal(2, asked)
        Assert.Throws(Of LanmelixException)(Sub() actions.Init(Element("<Actions><Event Id='x' Action='later'/></Actions>")))
    End Sub

    <Fact>
    Public Sub IniFilesAreWrittenAndReadThroughMisc()
        Dim ini As String = Path.Combine(StatGenTests.NewDir(), "hdoc.ini")

        Assert.True(Misc.WriteProfileString(ini, "Database Settings", "DBType", "ODBC"))
        Assert.True(Misc.WriteProfileString(ini, "ODBC Settings", "UserName", "anna"))
        Assert.True(Misc.WriteProfileString(ini, "ODBC Settings", "Password", "secret"))
        ' Sections and keys match without regard to case: this write replaces UserName instead of
        ' adding a key, so the file keeps just two sections, counted below by their '['
        ' characters.
        Assert.True(Misc.WriteProfileString(ini, "odbc settings", "username", "bert"))

        Dim credentials As LanmelixCredentials = Misc.GetHdocCredentialsFromIni(ini)
        Assert.Equal("bert", credentials.UserName)
        Assert.Equal("secret", credentials.Password)
        ' A missing section or key yields the default, and a Nothing default yields an empty
        ' string.
        Assert.Equal("300", Misc.GetProfileString(ini, "RasterDrawingParams", "Length", "300"))
        Assert.Equal("", Misc.GetProfileString(ini, "ODBC Settings", "Missing", Nothing))
        Assert.Equal(2, IO.File.ReadAllText(ini).Split("["c).Length - 1)
    End Sub

    <Fact>
    Public Sub CombinedLogWritesEveryMessageTypeIntoTheXmlLogAndSavesIt()
        Dim file As String = Path.Combine(StatGenTests.NewDir(), "log.xml")
        Dim xmlLog As New XmlLog()
        ' CombinedLog passes each call on to every log added; the file named by LogName is written
        ' on Save, and CurrentSection is the XmlLog's own.
        Dim log As New CombinedLog()
        log.Add(New ConsoleLog())
        log.Add(xmlLog)
        log.LogName = file
        Dim ids As New Hashtable()
        ids.Add("XMLID", "r1")

        log.NewConfig("Match", GetType(XmlLog))
        ' A ParamMessage after NewConfig lands in the Configuration element named after the node,
        ' with the passed element under Param.
        log.Write("Match", ILogWriter.MessageType.ParamMessage, "Config", "Configuration read", Element("<Node Name='Match'/>"))
        log.NewSection("Match", "Processing started.")
        log.Write("Match", ILogWriter.MessageType.ErrorMessage, "WrongKey", "Key is wrong.", "ROOM", ids)
        log.Write("Match", ILogWriter.MessageType.DebugMessage, "Debug", "Already GUID alias")
        ' Across NewSection and SelectSection the messages keep their writing order: the children
        ' of the Match node read Error, Debug, Status, without the ParamMessage.
        log.SelectSection("Match", "again")
        log.Write("Match", ILogWriter.MessageType.StatusMessage, "End", "Done")
        log.Save()

        Assert.Same(xmlLog.CurrentSection, log.CurrentSection)
        Dim saved As XmlDocument = Misc.SafeLoadXml(file)
        Assert.Equal("Match", saved.SelectSingleNode("/Log/Configuration[Param/Node]/@Name").Value)
        Dim kinds As String = ""
        ' Each name is followed by a space, hence the trailing space in the expected string.
        For Each message As XmlNode In saved.SelectNodes("/Log/Node[@NodeName='Match']/*")
            kinds &= message.Name & " "
        Next
        Assert.Equal("Error Debug Status ", kinds)
        ' The ids given with the error become Attrib elements under an Object element that carries
        ' the class.
        Assert.Equal("r1", saved.SelectSingleNode("//Error/Object[@Class='ROOM']/Attrib[@Name='XMLID']/@Value").Value)
    End Sub

End Class
