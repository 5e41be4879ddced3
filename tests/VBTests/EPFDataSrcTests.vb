Imports LacStandIn

''' <summary>
''' FiveDEPFDataSrc as the DCM add-in host calls it: created by its ProgId and handed the example's
''' database (examples/epf, through the database stand-in) and an MSXML document, against the 5D
''' LAC stand-in started here on a free port with a copy of the example's LAC data; while a test
''' runs, the plug-in's configuration points at that port.
''' </summary>
Public Class EPFDataSrcTests
    Implements IDisposable

    Private Shared ReadOnly s_sBinDir As String = Path.GetDirectoryName(GetType(EPFDataSrcTests).Assembly.Location)
    Private Shared ReadOnly s_sExampleDir As String = Path.Combine(Examples.Folder, "epf")
    Private Shared ReadOnly s_sConfigFile As String = Path.Combine(s_sBinDir, "..", "TXHIT", "EPF", "FiveDEPFDataSrc", "FiveDEPFDataSrcConfig.xml")
    ''' <summary>
    ''' Field initializers run before the constructor body, so this holds the configuration text
    ''' before SetConfig changes it. xUnit builds a new instance for each test, and Dispose writes
    ''' this text back, so a test's port, password or UseGenericForm edits do not reach the next
    ''' test.
    ''' </summary>
    Private ReadOnly m_sConfig As String = File.ReadAllText(s_sConfigFile)
    Private ReadOnly m_Lac As New LacServer()
    Private ReadOnly m_HDBase As New HDocBase.Base()
    ''' <summary>
    ''' The plug-in is created late-bound by its ProgId, as the host creates it, and is used through
    ''' IEPFDataSrc. CreateObject throws when that ProgId is not registered.
    ''' </summary>
    Private ReadOnly m_EPFSrc As AddInDCM.IEPFDataSrc = CType(CreateObject("FiveDEPFDataSrc.EPFDataSrc"), AddInDCM.IEPFDataSrc)

    ''' <summary>
    ''' The LAC data is copied into a fresh folder so that writes made by the Set tests change only
    ''' the copy. Start is given port 0 and the file, and its Port is read only after it has
    ''' started.
    ''' </summary>
    Public Sub New()
        Dim dir As String = StatGenTests.NewDir()
        File.Copy(Path.Combine(s_sExampleDir, "LacData.xml"), Path.Combine(dir, "LacData.xml"))
        m_Lac.Start(0, Path.Combine(dir, "LacData.xml"))
        Dim sUser As String = "epf"
        Dim sPassword As String = ""
        ' Reflection.Missing.Value is how COM interop passes an omitted optional argument.
        Dim vDBActVer As Object = Reflection.Missing.Value
        ' If the database named by epf.ini cannot be opened and its tools set up, the constructor
        ' fails, and so does the test.
        Assert.True(m_HDBase.InitTools(m_HDBase.OpenDB(sUser, sPassword, "3.2", False, Path.Combine(s_sExampleDir, "epf.ini"), "", vDBActVer)))
        SetConfig("ServerURL", "http://127.0.0.1:" & m_Lac.Port & "/5dwebservice/lac.asmx")
    End Sub

    ''' <summary>
    ''' The database is closed and the server stopped before the configuration file gets its saved
    ''' text back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_HDBase.CloseDB()
        m_Lac.Stop()
        File.WriteAllText(s_sConfigFile, m_sConfig)
    End Sub

    ''' <summary>
    ''' Each call loads the file, sets one attribute on the root element and saves it. The tests
    ''' expect the plug-in's next call to see the change, as the wrong-password and generic-form
    ''' cases show.
    ''' </summary>
    Private Shared Sub SetConfig(ByVal name As String, ByVal value As String)
        Dim config As New XmlDocument()
        config.Load(s_sConfigFile)
        config.DocumentElement.SetAttribute(name, value)
        config.Save(s_sConfigFile)
    End Sub

    ''' <summary>
    ''' VBA.Collection is 1-based. The values are added without keys, in the order they are given,
    ''' which is the form the multi-object methods take.
    ''' </summary>
    Private Shared Function Keys(ParamArray values() As String) As VBA.Collection
        Dim cKeyVals As New VBA.Collection()
        For Each value As String In values
            cKeyVals.Add(value)
        Next
        Return cKeyVals
    End Function

    ''' <summary>
    ''' MSXML's loadXML returns False instead of throwing on bad markup, so a malformed attribs
    ''' string gives an empty document.
    ''' </summary>
    Private Shared Function Form(ByVal attribs As String) As MSXML2.IXMLDOMDocument2
        Dim xmlDoc As New MSXML2.DOMDocument30()
        xmlDoc.loadXML("<object>" & attribs & "</object>")
        Return xmlDoc
    End Function

    ''' <summary>
    ''' If the plug-in left out the tslepf_hd_ attribute, selectSingleNode returns Nothing and
    ''' reading .text throws.
    ''' </summary>
    Private Shared Function Attrib(ByVal obj As MSXML2.IXMLDOMElement, ByVal name As String) As String
        Return obj.selectSingleNode("attrib[@name='tslepf_hd_" & name & "']").text
    End Function

    <Fact>
    Public Sub GetObjFormTemplateGivesTheClassFormElseOrWhenConfiguredTheGenericForm()
        ' The class is given as fdRum, yet the RUM form comes back. BYGGNAD has no form of its own
        ' and gets the generic one.
        Dim sRoomForm As String = m_EPFSrc.GetObjFormTemplate(m_HDBase, "fdRum", Nothing)
        Assert.Equal("RUM_5d_template.html", Path.GetFileName(sRoomForm))
        Assert.True(File.Exists(sRoomForm))
        Assert.Equal("Generic_5d_template.html", Path.GetFileName(m_EPFSrc.GetObjFormTemplate(m_HDBase, "BYGGNAD", Nothing)))
        SetConfig("UseGenericForm", "1")
        Assert.Equal("Generic_5d_template.html", Path.GetFileName(m_EPFSrc.GetObjFormTemplate(m_HDBase, "RUM", Nothing)))
    End Sub

    <Fact>
    Public Sub GetObjPropertiesReadsTheRoomByItsIdPathWithItsClass()
        Dim room As MSXML2.IXMLDOMElement = m_EPFSrc.GetObjProperties(m_HDBase, "FDRUM", "0101", New MSXML2.DOMDocument30())

        Assert.Equal("Entré", Attrib(room, "POPNAMN1"))
        Assert.Equal("42", Attrib(room, "AREA"))
        Assert.Equal("RUM", room.getAttribute("ObjectClass"))
        Assert.Equal("Rum", room.getAttribute("ClassDisplayName"))
        ' It logs in with the configuration's account.
        SetConfig("Password", "wrong")
        ' A login failure comes back as the returned element's text, not as an exception.
        Assert.Equal("Unknown user or wrong password: 'sys5d'.", m_EPFSrc.GetObjProperties(m_HDBase, "FDRUM", "0101", New MSXML2.DOMDocument30()).text)
    End Sub

    <Fact>
    Public Sub GetMultiObjPropertiesShowsWhatTheSpacesShareAndOtherCommandsTakeOneObject()
        ' POPNAMN1 comes back as the one value shared by both spaces, and POPNAMN2 comes back
        ' empty.
        Dim spaces As MSXML2.IXMLDOMElement = m_EPFSrc.GetMultiObjProperties(m_HDBase, "UTRYMME", Keys("U0102", "U0103"), New MSXML2.DOMDocument30())

        Assert.Equal("Kontor", Attrib(spaces, "POPNAMN1"))
        Assert.Equal("", Attrib(spaces, "POPNAMN2"))
        Assert.Equal("Utrymme", spaces.getAttribute("ClassDisplayName"))
        ' For RUM, asking for two keys throws an ApplicationException.
        Dim ex As ApplicationException = Assert.Throws(Of ApplicationException)(Function() m_EPFSrc.GetMultiObjProperties(m_HDBase, "RUM", Keys("0101", "0102"), New MSXML2.DOMDocument30()))
        Assert.Equal("Only one object should be retrieved", ex.Message)
    End Sub

    <Fact>
    Public Sub SetObjPropertiesRenamesTheRoomAndRefusesAClassItCannotUpdate()
        m_EPFSrc.SetObjProperties(m_HDBase, "RUM", "0101", Form("<attrib name='tslepf_hd_POPNAMN1'>Reception</attrib><attrib name='tslepf_hd_POPNAMN2'>Entré</attrib>"))

        Dim room As MSXML2.IXMLDOMElement = m_EPFSrc.GetObjProperties(m_HDBase, "RUM", "0101", New MSXML2.DOMDocument30())
        Assert.Equal("Reception", Attrib(room, "POPNAMN1"))
        Assert.Equal("Entré", Attrib(room, "POPNAMN2"))
        ' Assert.Throws checks the exact type, so a type derived from Exception would fail this
        ' check.
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() m_EPFSrc.SetObjProperties(m_HDBase, "BYGGNAD", "Kvarnhuset", Form("<attrib name='tslepf_hd_NAMN'>X</attrib>")))
        Assert.Equal("5d object data update is not supported", ex.Message)
    End Sub

    <Fact>
    Public Sub SetMultiObjPropertiesEditsEverySelectedSpace()
        m_EPFSrc.SetMultiObjProperties(m_HDBase, "UTRYMME", Keys("U0102", "U0103"), Form("<attrib name='tslepf_hd_POPNAMN2'>Kontor A</attrib>"))

        Assert.Equal("Kontor A", Attrib(m_EPFSrc.GetMultiObjProperties(m_HDBase, "UTRYMME", Keys("U0102", "U0103"), New MSXML2.DOMDocument30()), "POPNAMN2"))
        ' The edit made through UTRYMME U0102 is read back through RUM 0102.
        Assert.Equal("Kontor A", Attrib(m_EPFSrc.GetObjProperties(m_HDBase, "RUM", "0102", New MSXML2.DOMDocument30()), "POPNAMN2"))
    End Sub

End Class
