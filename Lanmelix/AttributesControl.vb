' Shows the attribute child elements of one or two XML elements in a ListView and lets the user
' edit the values of one side in place. Init builds the columns and stores the node UI, the
' attribute element name and the compare mode. ShowObjectAttributes then fills the rows, choosing
' a layout by the column count and, for three or four columns, by whether the element name is
' ObjectAttr or DocAttr. A double click opens a TextBox over the clicked cell, placed from the
' position stored by the preceding MouseDown. Enter, leaving the box, or another double click
' commits the change through SaveAttributeChange, which writes the new Value into the edited XML
' element and sets IsDirty. In three-column layouts with comparison on, differing rows are drawn
' red; rows changed by an edit turn green.
Imports Torvirio.Lanmelix.ICExplorer.UI4Common

Partial Public Class AttributesControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Index of the only column the edit box may change. ShowObjectAttributes also uses it to pick
    ''' the edited element: 1 selects the first element, and any other value selects the second.
    ''' </summary>
    Private m_iEditedCol As Integer

    ''' <summary>
    ''' Node UI whose DBConvertedInfo4Node supplies the attribute name mappings for the four-column
    ''' layouts.
    ''' </summary>
    Private m_ProcNodeUI As UI4Common

    ''' <summary>
    ''' Name of the ID attribute, taken from the node's ProcNode. Rows with this Name are left out
    ''' of every layout except the three-column DocAttr one.
    ''' </summary>
    Private m_sXMLIDName As String
    Private m_fIsDirty As Boolean
    ''' <summary>
    ''' The element that edits are written to, set on each ShowObjectAttributes call. It is exposed
    ''' through EditedObjectDocument so a caller can read the changes.
    ''' </summary>
    Private m_xeODEdited As System.Xml.XmlElement
    ''' <summary>
    ''' Row whose cell is open in the edit box. Nothing means no edit is open, which makes
    ''' SaveAttributeChange and the KeyDown handler do nothing.
    ''' </summary>
    Private m_lvCurrItem As System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' Last MouseDown arguments. DoubleClick carries no coordinates of its own, so it hit-tests
    ''' with these.
    ''' </summary>
    Private m_eMouseArgs As System.Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' Cell text when the edit began. SaveAttributeChange writes only when the box text differs
    ''' from it.
    ''' </summary>
    Private m_sOrgAttVal As String
    ''' <summary>
    ''' Element name used as the XPath child selector for every attribute row, for example
    ''' ObjectAttr or DocAttr.
    ''' </summary>
    Private m_sAttrName As String
    ''' <summary>
    ''' When True, three-column layouts color a row red when ValuesEqual judges its left and right
    ''' values different.
    ''' </summary>
    Private m_fCompareValues As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set to False by Init and CancelChanges, and to True after each value written into the XML.
    ''' The control itself never reads it.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            IsDirty = m_fIsDirty
        End Get
        Set(ByVal Value As Boolean)
            m_fIsDirty = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Title = sbTitle.Panels.Item(0).Text
        End Get
        Set(ByVal Value As String)
            sbTitle.Panels.Item(0).Text = Value
        End Set
    End Property

    ''' <summary>
    ''' When the status bar is visible, DoubleClick shifts the edit box down by its height.
    ''' </summary>
    Public Property TitleVisible() As Boolean
        Get
            TitleVisible = sbTitle.Visible
        End Get
        Set(ByVal Value As Boolean)
            sbTitle.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' The element chosen as editable by the last ShowObjectAttributes call, holding any values
    ''' changed since. It is Nothing until that call.
    ''' </summary>
    Public ReadOnly Property EditedObjectDocument() As System.Xml.XmlElement
        Get
            EditedObjectDocument = m_xeODEdited
        End Get
    End Property

    ''' <summary>
    ''' Same as the five-argument Init, with value comparison turned off.
    ''' </summary>
    Public Sub Init(ByVal titlesCollection As Collection, ByVal editedColumnIndex As Integer, ByVal nodeUI As Torvirio.Lanmelix.Base.ProcessingNodeUI, ByVal attributeName As String)
        Init(titlesCollection, editedColumnIndex, nodeUI, attributeName, False)
    End Sub


    ''' <summary>
    ''' Must run before ShowObjectAttributes, since the number of titles it turns into columns
    ''' decides which layout is filled. Two titles give name and value; three give name, left value
    ''' and right value; four give left name and value followed by right name and value.
    ''' </summary>
    Public Sub Init(ByVal titlesCollection As Collection, ByVal editedColumnIndex As Integer, ByVal nodeUI As Torvirio.Lanmelix.Base.ProcessingNodeUI, ByVal attributeName As String, ByVal compareValues As Boolean)

        m_iEditedCol = editedColumnIndex
        m_ProcNodeUI = nodeUI

        m_sXMLIDName = nodeUI.ProcNode.XmlIdName

        IsDirty = False
        m_sOrgAttVal = ""
        m_sAttrName = attributeName
        m_fCompareValues = compareValues

        AddColumns2ListV(titlesCollection)

        SetColumnsWidth()
    End Sub

    ''' <summary>
    ''' Rebuilds all rows from the two elements. Either may be Nothing, in which case the layouts
    ''' show only the other side. Only the first element is used with two columns, and a column
    ''' count other than two to four leaves the list empty.
    ''' </summary>
    Public Sub ShowObjectAttributes(ByVal xmlObjectDocumentA As System.Xml.XmlElement, ByVal xmlObjectDocumentB As System.Xml.XmlElement)

        lvAttrs.Items.Clear()

        If m_iEditedCol = 1 Then
            m_xeODEdited = xmlObjectDocumentA
        Else
            m_xeODEdited = xmlObjectDocumentB
        End If

        If lvAttrs.Columns.Count = 2 Then
            AddAttrs2LvC2(xmlObjectDocumentA)
        ElseIf lvAttrs.Columns.Count = 3 Then
            AddAttrs2LvC3(xmlObjectDocumentA, xmlObjectDocumentB)
        ElseIf lvAttrs.Columns.Count = 4 Then
            AddAttrs2LvC4(xmlObjectDocumentA, xmlObjectDocumentB)
        End If

        SetColumnsWidth()
    End Sub

    ''' <summary>
    ''' Commits the open edit. When the text changed, the cell is updated, the row turns green and
    ''' the value is written into the edited element. The box is closed in every case, so calling
    ''' this with nothing changed just hides it. Escape in txEdit_KeyDown is the only path that
    ''' closes the box without calling this.
    ''' </summary>
    Public Sub SaveAttributeChange()

        If m_lvCurrItem Is Nothing Then Return

        If m_sOrgAttVal <> txEdit.Text Then
            m_lvCurrItem.SubItems(m_iEditedCol).Text = txEdit.Text
            m_lvCurrItem.ForeColor = System.Drawing.Color.Green
            SaveAttribute2ObjectOrDocument(m_lvCurrItem, txEdit.Text)
        End If
        CloseEditBox()

    End Sub

    ''' <summary>
    ''' Clears only the dirty flag. Values already written into the XML elements, and the green
    ''' rows, stay as they are.
    ''' </summary>
    Public Sub CancelChanges()
        m_fIsDirty = False
    End Sub

    ''' <summary>
    ''' Splits the client width evenly. With a width of 400 and three columns, 400 / 3 - 1 = 132.33
    ''' is rounded to 132 per column, for a total of 396. The last column gets 400 - 396 - 1 = 3
    ''' more, ending at 135, so the columns fill 399 pixels.
    ''' </summary>
    Private Sub SetColumnsWidth()
        Dim clmHeader As System.Windows.Forms.ColumnHeader = Nothing
        Dim iTotColWidth, iOneColumnWidth, iClientAreaWidth As Integer
        lvAttrs.SuspendLayout()

        iTotColWidth = 0
        with lvAttrs.ClientRectangle
            iClientAreaWidth = .Width
        end with
        ' The division yields a Double, which is rounded on assignment to the Integer.
        iOneColumnWidth = iClientAreaWidth / lvAttrs.Columns.Count - 1
        For Each clmHeader In lvAttrs.Columns
            clmHeader.Width = iOneColumnWidth
            iTotColWidth += iOneColumnWidth
        Next
        ' After the loop, clmHeader is the last header, so at least one column must exist. The
        ' pixels lost to rounding go to that column.
        clmHeader.Width += (iClientAreaWidth - iTotColWidth - 1)
        lvAttrs.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Replaces all columns with one per title, in collection order. The width of 150 is temporary
    ''' because Init calls SetColumnsWidth right after.
    ''' </summary>
    Private Sub AddColumns2ListV(ByVal clColTitles As Collection)

        lvAttrs.Columns.Clear()
        For iCtr As Integer = 1 To clColTitles.Count
            lvAttrs.Columns.Add(clColTitles.Item(iCtr), 150, HorizontalAlignment.Left)
        Next iCtr

    End Sub

    ''' <summary>
    ''' Two-column layout: one row per attribute child of the element, with its Name and Value,
    ''' skipping the ID attribute. It does nothing when the element is Nothing.
    ''' </summary>
    Private Sub AddAttrs2LvC2(ByVal xeOD As System.Xml.XmlElement)

        Dim xeAttribute As System.Xml.XmlElement
        Dim saSubItems(1) As String
        Dim lviAttribute As System.Windows.Forms.ListViewItem

        If xeOD Is Nothing Then Exit Sub

        For Each xeAttribute In xeOD.SelectNodes(m_sAttrName)
            If xeAttribute.GetAttribute("Name") <> m_sXMLIDName Then
                saSubItems(0) = xeAttribute.GetAttribute("Name")
                saSubItems(1) = xeAttribute.GetAttribute("Value")
                lviAttribute = New ListViewItem(saSubItems)
                lvAttrs.Items.Add(lviAttribute)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Dispatches by attribute element name; with any other name the three-column list stays empty.
    ''' </summary>
    Private Sub AddAttrs2LvC3(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Select Case m_sAttrName
            Case "ObjectAttr"
                AddObjAttrs2LvC3(xeLeftOD, xeRightOD)
            Case "DocAttr"
                AddDocAttrs2LvC3(xeLeftOD, xeRightOD)
        End Select

    End Sub

    ''' <summary>
    ''' Rows follow the left element when it exists: each left attribute gets the right element's
    ''' Value for the same Name in the third column. Right attributes whose Name is absent on the
    ''' left are not listed. Only when the left element is Nothing are the right attributes listed
    ''' alone, with an empty middle column.
    ''' </summary>
    Private Sub AddObjAttrs2LvC3(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Dim xeAttribute As System.Xml.XmlElement
        Dim saSubItems(2) As String
        Dim lviAttribute As System.Windows.Forms.ListViewItem

        If xeLeftOD IsNot Nothing Then
            ' Objects from both editors are shown (e.g. Relations)
            For Each xeAttribute In xeLeftOD.SelectNodes(m_sAttrName)
                If xeAttribute.GetAttribute("Name") <> m_sXMLIDName Then
                    saSubItems(0) = xeAttribute.GetAttribute("Name")
                    saSubItems(1) = xeAttribute.GetAttribute("Value")
                    saSubItems(2) = ""
                    lviAttribute = New ListViewItem(saSubItems)
                    If xeRightOD IsNot Nothing Then
                        If m_fCompareValues Then
                            ' When the right element has no attribute of that Name,
                            ' SelectSingleNode returns Nothing and reading InnerText fails. Resume
                            ' Next skips the assignment, so the third column stays empty.
                            On Error Resume Next
                            lviAttribute.SubItems(2).Text = xeRightOD.SelectSingleNode(m_sAttrName & "[@Name='" & saSubItems(0) & "']/@Value").InnerText
                            On Error GoTo 0
                            ' A missing right value is compared as an empty string against the
                            ' left value.
                            If ValuesEqual(lviAttribute.SubItems(1).Text, lviAttribute.SubItems(2).Text) = False Then
                                lviAttribute.ForeColor = System.Drawing.Color.Red
                            End If
                        Else
                            On Error Resume Next
                            lviAttribute.SubItems(2).Text = xeRightOD.SelectSingleNode(m_sAttrName & "[@Name='" & saSubItems(0) & "']/@Value").InnerText
                            On Error GoTo 0
                        End If
                    End If
                    lvAttrs.Items.Add(lviAttribute)
                End If
            Next
        Else
            If xeRightOD IsNot Nothing Then
                ' Only object selected in the right editor is shown (e.g. Active)
                For Each xeAttribute In xeRightOD.SelectNodes(m_sAttrName)
                    If xeAttribute.GetAttribute("Name") <> m_sXMLIDName Then
                        saSubItems(0) = xeAttribute.GetAttribute("Name")
                        saSubItems(1) = ""
                        saSubItems(2) = xeAttribute.GetAttribute("Value")
                        lviAttribute = New ListViewItem(saSubItems)
                        lvAttrs.Items.Add(lviAttribute)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Delegates to XmlComparer.CompareValuesOfUnknownTypes; True means the two texts count as
    ''' equal.
    ''' </summary>
    Private Shared Function ValuesEqual(ByVal valueA As String, ByVal valueB As String) As Boolean
        Return XmlComparer.CompareValuesOfUnknownTypes(valueA, valueB)
    End Function

    ''' <summary>
    ''' Mirrors the object layout but is driven by the right element. Each right attribute is listed
    ''' with its value in the third column and the left value of the same Name in the second.
    ''' Left-only attributes are listed only when the right element is Nothing. Rows here are not
    ''' filtered by the ID attribute name, and the list is cleared again.
    ''' </summary>
    Private Sub AddDocAttrs2LvC3(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Dim xeAttribute As System.Xml.XmlElement
        Dim saSubItems(2) As String
        Dim lviAttribute As System.Windows.Forms.ListViewItem
        Dim leftDocAttrib As System.Xml.XmlAttribute

        lvAttrs.Items.Clear()

        If xeRightOD IsNot Nothing Then
            For Each xeAttribute In xeRightOD.SelectNodes(m_sAttrName)
                saSubItems(0) = xeAttribute.GetAttribute("Name")
                saSubItems(1) = ""
                saSubItems(2) = xeAttribute.GetAttribute("Value")
                lviAttribute = New ListViewItem(saSubItems)
                If xeLeftOD IsNot Nothing Then
                    ' Any edited attribute is shown (e.g. Active msgIn )
                    leftDocAttrib = xeLeftOD.SelectSingleNode(m_sAttrName & "[@Name='" & saSubItems(0) & "']/@Value")
                    ' The missing-node case is tested explicitly here rather than trapped, so a
                    ' right attribute with no left counterpart keeps an empty second column.
                    If IsNothing(leftDocAttrib) = False Then
                        lviAttribute.SubItems(1).Text = leftDocAttrib.InnerText
                    End If
                    ' Comparison runs only when both elements exist.
                    If m_fCompareValues = True Then
                        If ValuesEqual(lviAttribute.SubItems(1).Text, lviAttribute.SubItems(2).Text) = False Then
                            lviAttribute.ForeColor = System.Drawing.Color.Red
                        End If
                    End If
                End If
                lvAttrs.Items.Add(lviAttribute)
            Next
        ElseIf xeLeftOD IsNot Nothing Then
            For Each xeAttribute In xeLeftOD.SelectNodes(m_sAttrName)
                saSubItems(0) = xeAttribute.GetAttribute("Name")
                saSubItems(1) = xeAttribute.GetAttribute("Value")
                saSubItems(2) = ""
                lviAttribute = New ListViewItem(saSubItems)
                lvAttrs.Items.Add(lviAttribute)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Dispatches like AddAttrs2LvC3; other names leave the list empty.
    ''' </summary>
    Private Sub AddAttrs2LvC4(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Select Case m_sAttrName
            Case "ObjectAttr"
                AddObjAttrs2LvC4(xeLeftOD, xeRightOD)
            Case "DocAttr"
                AddDocAttrs2LvC4(xeLeftOD, xeRightOD)
        End Select

    End Sub

    ''' <summary>
    ''' Pairs attributes whose names differ between the sides. Each left attribute is mapped to a
    ''' right name with GetOutputObjectAttributeName, using the left element's Class, and shown with
    ''' its right value. The mapped names are remembered, so the second pass lists only right
    ''' attributes that no left row has claimed, mapping those back with
    ''' GetInputObjectAttributeName. With no left element, right attributes are listed alone in the
    ''' last two columns.
    ''' </summary>
    Private Sub AddObjAttrs2LvC4(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Dim xeAttribute2 As System.Xml.XmlElement
        Dim saSubItems2(3) As String
        Dim lviAttribute2 As System.Windows.Forms.ListViewItem
        Dim ldicRightAttributes As Hashtable

        ' Keys are right-side names already shown beside a left attribute. Hashtable.Add raises an
        ' error on a repeated key, so two left attributes mapping to the same right name end the
        ' fill at the second one, and the error propagates out of ShowObjectAttributes.
        ldicRightAttributes = New Hashtable()

        If xeLeftOD IsNot Nothing Then
            ' Objects from both editors are shown (e.g. Relations)
            Dim sLeftClass As String = xeLeftOD.GetAttribute("Class")
            For Each xeAttribute2 In xeLeftOD.SelectNodes(m_sAttrName)
                If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                    saSubItems2(0) = xeAttribute2.GetAttribute("Name")
                    saSubItems2(1) = xeAttribute2.GetAttribute("Value")
                    saSubItems2(2) = ""
                    saSubItems2(3) = ""
                    If xeRightOD IsNot Nothing Then
                        Dim oObjectAttributeReplyData As Torvirio.Lanmelix.Base.ObjectAttributeReplyData = m_ProcNodeUI.DBConvertedInfo4Node.GetOutputObjectAttributeName(sLeftClass, saSubItems2(0))
                        ' An empty mapped name means no counterpart. The third and fourth columns
                        ' stay empty, the row opens read-only in DoubleClick, and the name is not
                        ' recorded.
                        If oObjectAttributeReplyData.ObjectAttributeName.Length > 0 Then
                            saSubItems2(2) = oObjectAttributeReplyData.ObjectAttributeName
                            ' A missing right attribute leaves the fourth column empty, as in the
                            ' three-column layout.
                            On Error Resume Next
                            saSubItems2(3) = xeRightOD.SelectSingleNode(m_sAttrName & "[@Name='" & oObjectAttributeReplyData.ObjectAttributeName & "']/@Value").InnerText
                            On Error GoTo 0
                            ldicRightAttributes.Add(oObjectAttributeReplyData.ObjectAttributeName, oObjectAttributeReplyData.ObjectAttributeName)
                        End If
                    End If
                    lviAttribute2 = New ListViewItem(saSubItems2)
                    lvAttrs.Items.Add(lviAttribute2)
                End If
            Next

            ' Add all attributes from the additional object that are not in the first list
            If xeRightOD IsNot Nothing Then
                For Each xeAttribute2 In xeRightOD.SelectNodes(m_sAttrName)
                    ' Check first if it not already present in the first document
                    If ldicRightAttributes.Contains(xeAttribute2.GetAttribute("Name")) = False Then
                        If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                            Dim sRightClass As String = xeRightOD.GetAttribute("Class")
                            saSubItems2(0) = ""
                            saSubItems2(1) = ""
                            saSubItems2(2) = xeAttribute2.GetAttribute("Name")
                            saSubItems2(3) = xeAttribute2.GetAttribute("Value")
                            Dim oObjectAttributeReplyData As Torvirio.Lanmelix.Base.ObjectAttributeReplyData = m_ProcNodeUI.DBConvertedInfo4Node.GetInputObjectAttributeName(sRightClass, saSubItems2(2))
                            If oObjectAttributeReplyData.ObjectAttributeName.Length > 0 Then
                                saSubItems2(0) = oObjectAttributeReplyData.ObjectAttributeName
                                On Error Resume Next
                                saSubItems2(1) = xeLeftOD.SelectSingleNode(m_sAttrName & "[@Name='" & oObjectAttributeReplyData.ObjectAttributeName & "']/@Value").InnerText
                                On Error GoTo 0
                            End If
                            lviAttribute2 = New ListViewItem(saSubItems2)
                            lvAttrs.Items.Add(lviAttribute2)
                        End If
                    End If
                Next
            End If
        Else
            ' Only objects from the right editor is shown (e.g. Active, Changed, Pattern)
            If xeRightOD IsNot Nothing Then
                For Each xeAttribute2 In xeRightOD.SelectNodes(m_sAttrName)
                    If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                        saSubItems2(0) = ""
                        saSubItems2(1) = ""
                        saSubItems2(2) = xeAttribute2.GetAttribute("Name")
                        saSubItems2(3) = xeAttribute2.GetAttribute("Value")
                        lviAttribute2 = New ListViewItem(saSubItems2)
                        lvAttrs.Items.Add(lviAttribute2)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pairing as the object layout, but driven from the right element. Each right attribute
    ''' is mapped to a left name with GetInputDocumentAttributeName, using the right element's
    ''' DocType. The left names shown are recorded, and a second pass adds the left attributes not
    ''' recorded. Without a right element, left attributes alone fill the first two columns.
    ''' </summary>
    Private Sub AddDocAttrs2LvC4(ByVal xeLeftOD As System.Xml.XmlElement, ByVal xeRightOD As System.Xml.XmlElement)

        Dim xeAttribute2 As System.Xml.XmlElement
        Dim saSubItems2(3) As String
        Dim lviAttribute2 As System.Windows.Forms.ListViewItem
        Dim ldicRightAttributes As Hashtable

        ' The keys are left-side names, since the mapping here runs from right to left.
        ldicRightAttributes = New Hashtable()

        If xeRightOD IsNot Nothing Then
            Dim sDocType As String = xeRightOD.GetAttribute("DocType")
            For Each xeAttribute2 In xeRightOD.SelectNodes(m_sAttrName)
                If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                    saSubItems2(0) = ""
                    saSubItems2(1) = ""
                    saSubItems2(2) = xeAttribute2.GetAttribute("Name")
                    saSubItems2(3) = xeAttribute2.GetAttribute("Value")
                    If xeLeftOD IsNot Nothing Then
                        ' Any edited attribute is shown (e.g. Active msgIn )
                        Dim sLeftAttributeName As String = ""
                        sLeftAttributeName = m_ProcNodeUI.DBConvertedInfo4Node.GetInputDocumentAttributeName(sDocType, saSubItems2(2))
                        If sLeftAttributeName.Length > 0 Then
                            saSubItems2(0) = sLeftAttributeName
                            On Error Resume Next
                            saSubItems2(1) = xeLeftOD.SelectSingleNode(m_sAttrName & "[@Name='" & sLeftAttributeName & "']/@Value").InnerText
                            On Error GoTo 0
                            ' The same duplicate-key rule applies: two right attributes mapping to
                            ' one left name raise an error here.
                            ldicRightAttributes.Add(sLeftAttributeName, sLeftAttributeName)
                        End If
                    End If
                    lviAttribute2 = New ListViewItem(saSubItems2)
                    lvAttrs.Items.Add(lviAttribute2)
                End If
            Next
            If xeLeftOD IsNot Nothing Then
                For Each xeAttribute2 In xeLeftOD.SelectNodes(m_sAttrName)
                    ' Check first if it is not already present in the first document
                    If ldicRightAttributes.Contains(xeAttribute2.GetAttribute("Name")) = False Then
                        If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                            saSubItems2(0) = xeAttribute2.GetAttribute("Name")
                            saSubItems2(1) = xeAttribute2.GetAttribute("Value")
                            saSubItems2(2) = ""
                            saSubItems2(3) = ""
                            lviAttribute2 = New ListViewItem(saSubItems2)
                            lvAttrs.Items.Add(lviAttribute2)
                        End If
                    End If
                Next
            End If
        ElseIf xeLeftOD IsNot Nothing Then
            For Each xeAttribute2 In xeLeftOD.SelectNodes(m_sAttrName)
                If xeAttribute2.GetAttribute("Name") <> m_sXMLIDName Then
                    saSubItems2(0) = xeAttribute2.GetAttribute("Name")
                    saSubItems2(1) = xeAttribute2.GetAttribute("Value")
                    saSubItems2(2) = ""
                    saSubItems2(3) = ""
                    lviAttribute2 = New ListViewItem(saSubItems2)
                    lvAttrs.Items.Add(lviAttribute2)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Hides the box and forgets the row without touching the list or the XML, so any typed text is
    ''' dropped.
    ''' </summary>
    Private Sub CloseEditBox()
        m_lvCurrItem = Nothing
        txEdit.Visible = False
    End Sub

    ''' <summary>
    ''' In the four-column layout, the editable values belong to the right-side names in the third
    ''' column; otherwise the Name in the first column identifies the attribute. Only the first
    ''' matching child gets the new Value. With no match nothing is written, yet IsDirty is still
    ''' set. m_xeODEdited is dereferenced, so it must not be Nothing.
    ''' </summary>
    Private Sub SaveAttribute2ObjectOrDocument(ByVal item As System.Windows.Forms.ListViewItem, ByVal attributeValue As String)

        Dim xeAtrribute As System.Xml.XmlElement
        Dim sAttributeName As String

        If lvAttrs.Columns.Count = 4 Then
            sAttributeName = item.SubItems.Item(2).Text
        Else
            sAttributeName = item.SubItems.Item(0).Text
        End If

        For Each xeAtrribute In m_xeODEdited.SelectNodes(m_sAttrName)
            If sAttributeName = xeAtrribute.GetAttribute("Name") Then
                xeAtrribute.SetAttribute("Value", attributeValue)
                Exit For
            End If
        Next

        IsDirty = True

    End Sub

    ''' <summary>
    ''' Commits any open edit first, then opens the box on the clicked cell. The box is read-only
    ''' unless the clicked column is m_iEditedCol.
    ''' </summary>
    Private Sub lvAttrs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAttrs.DoubleClick

        Dim iColIndx As Integer
        Dim iColLeftX As Integer = 0

        SaveAttributeChange()
        txEdit.Text = ""

        ' A double click on empty space below the rows finds no item and leaves the box closed.
        m_lvCurrItem = lvAttrs.GetItemAt(m_eMouseArgs.X, m_eMouseArgs.Y)
        If m_lvCurrItem Is Nothing Then Return
        With lvAttrs.GetItemRect(m_lvCurrItem.Index)
            txEdit.Top = .Top
            ' The item rectangle is relative to the list, so the box is shifted down by the status
            ' bar's height when the bar is shown.
            If sbTitle.Visible = True Then
                txEdit.Top += sbTitle.Height
            End If
            txEdit.Height = .Height
        End With
    
        ' Walks the columns, adding one pixel per column boundary, until X falls inside one. With
        ' widths 132, 132 and 135 and X = 150, column 0 fails because 150 < 133 is false, so the
        ' left edge becomes 133. Column 1 matches because 150 < 266, and the box opens at
        ' lvAttrs.Left + 135.
        For iColIndx = 0 To lvAttrs.Columns.Count - 1
            If m_eMouseArgs.X < iColLeftX + lvAttrs.Columns.Item(iColIndx).Width + 1 Then
                txEdit.Width = lvAttrs.Columns.Item(iColIndx).Width
                m_sOrgAttVal = m_lvCurrItem.SubItems(iColIndx).Text
                txEdit.Text = m_sOrgAttVal
                If iColIndx = m_iEditedCol Then
                    txEdit.ReadOnly = False
                Else
                    txEdit.ReadOnly = True
                End If
                ' In the four-column layout, an empty third column means the row has no right
                ' attribute, so every cell of that row is read-only.
                If lvAttrs.Columns.Count = 4 Then
                    ' If we have 4 columns in the attributes list and no class for the attribute then it is read-only 
                    If m_lvCurrItem.SubItems.Item(2).Text.Length = 0 Then
                        txEdit.ReadOnly = True
                    End If
                End If
                Exit For
            Else
                iColLeftX += lvAttrs.Columns.Item(iColIndx).Width + 1
            End If
        Next iColIndx

        txEdit.Left = lvAttrs.Left + iColLeftX + 2
        txEdit.Font = m_lvCurrItem.Font
        txEdit.BackColor = System.Drawing.Color.White
        txEdit.Visible = True
        txEdit.Focus()

    End Sub

    ''' <summary>
    ''' Stored only for lvAttrs_DoubleClick, which relies on a MouseDown arriving before it.
    ''' </summary>
    Private Sub lvAttrs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvAttrs.MouseDown

        m_eMouseArgs = e

    End Sub

    ''' <summary>
    ''' Moving focus away from the box commits the edit, so clicking elsewhere saves rather than
    ''' discards.
    ''' </summary>
    Private Sub txEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txEdit.Leave

        SaveAttributeChange()

    End Sub

    ''' <summary>
    ''' Enter commits and Escape discards. In a read-only box both keys are ignored, so the box
    ''' closes only when focus leaves it.
    ''' </summary>
    Private Sub txEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txEdit.KeyDown

        If m_lvCurrItem Is Nothing Then Return
        If txEdit.ReadOnly Then Return
        If e.KeyCode = Keys.Enter Then
            SaveAttributeChange()
            lvAttrs.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            CloseEditBox()
            lvAttrs.Focus()
        End If

    End Sub

End Class
