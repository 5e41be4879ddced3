Imports System.Reflection
Imports System.Windows.Forms
Imports Torvirio.Lanmelix

''' <summary>
''' Drives an XmlValidUI window by setting its non-public controls through reflection, clicking its
''' validate button and capturing what it writes to the console. The test writes a schema and two
''' XML files, checks that the target-namespace box holds the schema's namespace after a checkbox is
''' toggled, then expects an OK report for the valid file and a Break report for the invalid one.
''' </summary>
Public Class XmlValidUITests

    Private Const TargetNs As String = "urn:lanmelix-test"

    Private Shared Function Field(Of T)(ByVal form As XmlValidUI, ByVal name As String) As T
        ' Finds an instance field of any visibility by name and casts its value to T, so the test
        ' can reach the form's private controls.
        Return CType(GetType(XmlValidUI).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(form), T)
    End Function

    Private Shared Function Validate(ByVal form As XmlValidUI, ByVal xmlFile As String) As String
        Field(Of TextBox)(form, "_txtXMLFile").Text = xmlFile
        Dim output As New StringWriter()
        ' The validation report is read from the console, so output is redirected into a buffer
        ' for the click. Finally restores the previous writer even if the click throws.
        Dim previous As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            Field(Of Button)(form, "_btnValidate").PerformClick()
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString()
    End Function

    <Fact>
    Public Sub WindowReportsValidAndInvalidFilesAndReadsTheTargetNamespace()
        Dim dir As String = StatGenTests.NewDir()
        Dim xsd As String = StatGenTests.WriteFile(dir, "room.xsd", _
            "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='" & TargetNs & "' elementFormDefault='qualified'>" & _
            "<xs:element name='Room'><xs:complexType><xs:attribute name='Area' type='xs:decimal' use='required'/></xs:complexType></xs:element></xs:schema>")
        Dim good As String = StatGenTests.WriteFile(dir, "good.xml", "<Room xmlns='" & TargetNs & "' Area='12.5'/>")
        ' "large" is not an xs:decimal, so the required Area attribute fails the schema while
        ' good.xml's 12.5 passes.
        Dim bad As String = StatGenTests.WriteFile(dir, "bad.xml", "<Room xmlns='" & TargetNs & "' Area='large'/>")

        Using form As New XmlValidUI()
            form.Show()
            Field(Of TextBox)(form, "_txtXSDFile").Text = xsd
            Dim useLanmelix As CheckBox = Field(Of CheckBox)(form, "_chkUseTrgNmspForLANMELIX")
            useLanmelix.Checked = True
            useLanmelix.Checked = False
            Assert.Equal(TargetNs, Field(Of TextBox)(form, "_txtTargetNamespace").Text)

            Assert.Contains("Validation OK", Validate(form, good))
            Assert.Contains("Validation Break", Validate(form, bad))
        End Using
    End Sub

End Class
