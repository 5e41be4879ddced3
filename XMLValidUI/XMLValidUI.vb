' Windows form that collects an XML file path, an XSD file path and a target namespace, checks
' them, and passes them to XMLValidator.ValidateXml. It writes the inputs and the pass or fail
' result to the console. The checkbox decides where the namespace comes from. When it is checked,
' the combo box text is used. When it is unchecked, the text box is used, and it is refilled from
' XMLValidator.GetTargetNamespace after an XSD is picked or when the box is cleared. CheckValues
' runs first, so validation starts only with every needed field filled in.
Option Strict On
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO
Imports Torvirio.Xml

Public Class XmlValidUI

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Stops at the first missing or nonexistent input and shows one message for it, so the user
    ''' sees one problem at a time. The namespace check reads the control that the checkbox
    ''' currently selects.
    ''' </summary>
    Private Function CheckValues() As Boolean
        'check TDXMXMLConfDoc nessesary values

        If txtXMLFile.Text = "" Then
            MsgBox("XMLFile filename must be specified.")
            Return False
        End If
        If txtXSDFile.Text = "" Then
            MsgBox("XSDFile filename must be specified.")
            Return False
        End If

        If Not IO.File.Exists(txtXMLFile.Text) Then
            MsgBox("Specified XMLFile not exist")
            Return False
        End If
        If Not IO.File.Exists(txtXSDFile.Text) Then
            MsgBox("Specified XSDFile not exist")
            Return False
        End If

        If chkUseTrgNmspForLANMELIX.CheckState = CheckState.Checked Then
            If (cmbTargetNamespace.Text = "") Then
                MsgBox("TargetNamespace must be specified")
                Return False
            End If
        Else
            If (txtTargetNamespace.Text = "") Then
                MsgBox("TargetNamespace must be specified")
                Return False
            End If
        End If

        Return True

    End Function

    Private Sub btnValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnValidate.Click
        If Not CheckValues() Then
            Exit Sub
        End If

        Dim TargetNamespace As String

        ' This uses the same control choice as CheckValues, so the namespace passed on is the one
        ' that was checked there.
        If chkUseTrgNmspForLANMELIX.CheckState = CheckState.Checked Then
            TargetNamespace = cmbTargetNamespace.Text
        Else
            TargetNamespace = txtTargetNamespace.Text
        End If

        Console.WriteLine("================================================================")
        Console.WriteLine("Validation started")
        Console.WriteLine("XML file: " & txtXMLFile.Text)
        Console.WriteLine("XSD file: " & txtXSDFile.Text)
        Console.WriteLine("TargetNamespace: " & TargetNamespace)

        ' The Boolean result picks which outcome line follows the logged inputs.
        If XMLValidator.ValidateXml(txtXMLFile.Text, txtXSDFile.Text, TargetNamespace) Then
            System.Console.WriteLine("Validation OK")
        Else
            System.Console.WriteLine("Validation Break")
        End If


    End Sub

    Private Sub btnGetXMLFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetXMLFile.Click
        OpenFileDialog1.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        ' Clearing FileName keeps the shared dialog from opening with the path chosen for the
        ' other file.
        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtXMLFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnGetXSDFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetXSDFile.Click
        OpenFileDialog1.Filter = "XSD files (*.xsd)|*.xsd|All files (*.*)|*.*"
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtXSDFile.Text = OpenFileDialog1.FileName

        End If
        ' The namespace is refreshed from the XSD only in text-box mode, so the combo box value is
        ' left alone.
        If chkUseTrgNmspForLANMELIX.CheckState = CheckState.Unchecked Then
            txtTargetNamespace.Text = XMLValidator.GetTargetNamespace(txtXSDFile.Text)
        End If
    End Sub

    Private Sub chkUseTrgNmspForLANMELIX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseTrgNmspForLANMELIX.CheckedChanged
        If chkUseTrgNmspForLANMELIX.CheckState = CheckState.Checked Then
            cmbTargetNamespace.Visible = True
            txtTargetNamespace.Visible = False
        Else
            cmbTargetNamespace.Visible = False
            txtTargetNamespace.Visible = True
            ' Returning to text-box mode reads the namespace again from the current XSD path and
            ' replaces anything typed earlier.
            txtTargetNamespace.Text = XMLValidator.GetTargetNamespace(txtXSDFile.Text)
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
