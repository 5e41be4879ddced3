' Shows logical documents in a list and reports user actions on it to the host through events.
' ShowXml fills the list from XML. LogDocId reads or sets the selection by the text of an item's
' first column. List selection changes and double-clicks are passed on as-is. The context-menu
' item and the button both raise ChangeDocumentClick, so the host handles them the same way.
Partial Public Class DocList

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Event SelectedIndexChanged As EventHandler(Of EventArgs)
    Public Event ListDoubleClick As EventHandler(Of EventArgs)
    Public Event ChangeDocumentClick As EventHandler(Of EventArgs)

    Private Sub lvDocs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDocs.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

    Private Sub lvDocs_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvDocs.DoubleClick
        RaiseEvent ListDoubleClick(sender, e)
    End Sub

    ''' <summary>
    ''' Get returns the first selected item's first-column text, or "" when nothing is selected. Set
    ''' selects only the first item whose text matches exactly; with no match the selection is left
    ''' unchanged.
    ''' </summary>
    Public Property LogDocId() As String
        Get
            Dim liItem As ListViewItem
            For Each liItem In lvDocs.SelectedItems
                Return liItem.Text
            Next
            Return ""
        End Get
        Set(ByVal value As String)
            Dim liItem As ListViewItem
            For Each liItem In lvDocs.Items
                If value = liItem.Text Then
                    liItem.Selected = True
                    Return
                End If
            Next
        End Set

    End Property
    Public Sub ShowXml(ByVal xmlData As Xml.XmlElement)
        Dim xnList As Xml.XmlNodeList
        Dim xnDoc As Xml.XmlElement
        Dim liNew As ListViewItem
        Dim sArr(1) As String
        Dim intCntr As Integer
        intCntr = -1
        lvDocs.Items.Clear()
        ' "//" searches the whole owning document, not just below xmlData. Each PhysDoc becomes
        ' one row holding its parent LogDoc's ID and its own Name. A LogDoc with two PhysDoc
        ' children therefore gives two rows with the same ID.
        xnList = xmlData.SelectNodes("//LogDocs/LogDoc/PhysDoc")
        If xnList.Count = 0 Then Return
        For Each xnDoc In xnList
            ' Each LogDoc parent must carry an ID attribute for the row to be built.
            sArr(0) = xnDoc.ParentNode.Attributes.GetNamedItem("ID").Value
            sArr(1) = xnDoc.GetAttribute("Name")
            liNew = New ListViewItem(sArr)
            lvDocs.Items.Add(liNew)
            If intCntr = -1 Then intCntr = 0
        Next xnDoc
        ' Once any row is added, intCntr is 0, so the first row ends up selected after loading and
        ' the host sees a selection change.
        If intCntr >= 0 Then
            lvDocs.Items(0).Selected = True
        End If

    End Sub

    Private Sub ChangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeToolStripMenuItem.Click
        RaiseEvent ChangeDocumentClick(sender, e)
    End Sub

    Private Sub btnChangeDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeDocument.Click
        RaiseEvent ChangeDocumentClick(sender, e)
    End Sub
End Class
