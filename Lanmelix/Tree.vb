' A user control that shows an XML hierarchy of HObject elements in a tree view, with a legend of
' XPath filters whose selection builds a list of matching elements that four toolbar buttons step
' through. ShowXml stores the class info collections and the id attribute name, then builds only
' the top level. Deeper levels are added on expand, where a placeholder child is replaced by the
' real next level. SetFilters should run before ShowXml so icons and the legend exist, and
' SetIdCollectionFromLog must run before ShowXml because AddNextHierLevel reads that table without
' a null check. Tree selection changes are passed on through the Selected event.
Imports System.Windows.Forms
Imports System.Xml
Imports Torvirio.Lanmelix.Base
Imports Torvirio.Lanmelix.Base.Misc

Public Class Tree
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Both image lists are created here so SetFilters can always clear and refill them, even
        ' before any filters are set.
        m_imageList = New ImageList
        m_ToolBarImageList = New ImageList
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Raised from AfterSelect, passing on the tree view as sender and its event args unchanged.
    ''' </summary>
    Public Event Selected As EventHandler(Of TreeViewEventArgs)

    ''' <summary>
    ''' Used for elements marked MainTree="1", and for every element when no input collection was
    ''' given.
    ''' </summary>
    Dim m_outClInfo As ClassInfoCollection
    Dim m_inpClInfo As ClassInfoCollection
    ''' <summary>
    ''' Name of the ObjectAttr whose Value serves as an element's id.
    ''' </summary>
    Dim m_sXMLIDName As String
    ''' <summary>
    ''' First HObject under a Hierarchy element; its HObject children form the top tree level, and
    ''' searches start from it.
    ''' </summary>
    Dim m_xeHObjectRoot As XmlElement
    ''' <summary>
    ''' Elements matching the selected legend filter, and the index of the one currently shown.
    ''' </summary>
    Dim m_xnlFindList As XmlNodeList
    Dim m_iFindPosition As Integer
    ''' <summary>
    ''' Holds the Filter elements, each with name, icon and expr attributes.
    ''' </summary>
    Dim m_exFilters As XmlElement
    ''' <summary>
    ''' Ids whose tree nodes are drawn red and underlined.
    ''' </summary>
    Dim m_htIDsFromLog As Hashtable
    Dim m_imageList As ImageList
    Dim m_ToolBarImageList As ImageList
    Dim m_ShowClassName As Boolean = False

    Public Property ShowClassName() As Boolean
        Get
            Return m_ShowClassName
        End Get
        Set(ByVal value As Boolean)
            m_ShowClassName = value
        End Set
    End Property

    Public Property CurrentObjectByXmlId() As String
        Get
            If tvHier.SelectedNode Is Nothing Then
                Return Nothing
            Else
                Return GetXmlIdValue(tvHier.SelectedNode.Tag, m_sXMLIDName)
            End If
        End Get
        Set(ByVal value As String)
            ' Nothing and empty ids are ignored, leaving the current selection as it is.
            If tvHier.Nodes.Count = 0 Then Exit Property
            If value = Nothing Then Exit Property
            If value.Length = 0 Then Exit Property
            ' The // path searches the whole document for the id, and the element found then goes
            ' through the HObject setter.
            CurrentObjectByHobject = GetXmlElementByXmlId(m_xeHObjectRoot, value)
        End Set
    End Property

    Public Property CurrentObjectByHobject() As XmlElement
        Get
            If tvHier.SelectedNode Is Nothing Then
                Return Nothing
            Else
                Return tvHier.SelectedNode.Tag
            End If
        End Get
        Set(ByVal value As XmlElement)
            ' Only nodes already created are searched, so an element under a parent that was never
            ' expanded yields Nothing and the selection stays unchanged.
            Dim tn As TreeNode = FindNodeByHObject(value)
            If tn Is Nothing Then Exit Property
            If Not tn.IsVisible Then tn.EnsureVisible()
            tvHier.SelectedNode = tn
        End Set
    End Property

    Public Sub SetFilters(ByVal xmlFilters As XmlElement)
        m_exFilters = xmlFilters
        m_imageList.Images.Clear()
        If xmlFilters Is Nothing Then Exit Sub
        LegendView.BeginUpdate()
        LegendView.Clear()
        ' Width -1 is only a placeholder; the next line makes the single column fill the list.
        LegendView.Columns.Add(m_exFilters.GetAttribute("ColumnName"), -1, HorizontalAlignment.Center)
        LegendView.Columns(0).Width = LegendView.ClientRectangle.Width
        m_imageList.Images.Clear()
        ' Image 0 is the empty icon, so an index of 0 from GetImageIndex means no filter matched
        ' and filter n uses image n.
        Dim sFullFN As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Tree).Assembly.Location), "empty.ico")
        m_imageList.Images.Add(LoadImageCopy(sFullFN))

        For Each xe As XmlElement In m_exFilters.SelectNodes("Filter")
            Dim sIconFN As String = xe.GetAttribute("icon")
            sFullFN = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Tree).Assembly.Location), sIconFN)

            m_imageList.Images.Add(LoadImageCopy(sFullFN))
            ' After the empty icon, the image index equals the filter's 1-based position, e.g. 1
            ' for the first filter.
            Dim lvItem As New ListViewItem(xe.GetAttribute("name"), m_imageList.Images.Count - 1)
            ' The filter expression is kept on the item and read back by RestoreObjList.
            lvItem.Tag = xe.GetAttribute("expr")
            LegendView.Items.Add(lvItem)
        Next
        LegendView.SmallImageList = m_imageList
        LegendView.LargeImageList = m_imageList
        LegendView.EndUpdate()
        tvHier.ImageList = m_imageList

        m_ToolBarImageList.Images.Clear()
        ' Order must match the button indices 0 to 3 handled in ToolBar1_ButtonClick.
        Dim sButtons() As String = {"first.bmp", "prev.bmp", "next.bmp", "last.bmp"}

        For Each sButtonFN As String In sButtons
            Dim sButtonFullFN As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(Tree).Assembly.Location), sButtonFN)
            m_ToolBarImageList.Images.Add(LoadImageCopy(sButtonFullFN))
        Next
        ToolBar1.ImageList = m_ToolBarImageList

        m_ToolBarImageList.TransparentColor = System.Drawing.Color.White

        ' Stays disabled until a legend item is chosen and ControlToolbarButtons runs.
        ToolBar1.Enabled = False
        For iButton As Integer = 0 To 3
            ToolBar1.Buttons(iButton).Enabled = False
        Next iButton
    End Sub

    ''' <summary>
    ''' Copies the image into a new Bitmap and disposes the loaded one, so Image.FromFile does not
    ''' keep the file locked.
    ''' </summary>
    Private Shared Function LoadImageCopy(ByVal sFileName As String) As Image
        Using img As Image = Image.FromFile(sFileName)
            Return New Bitmap(img)
        End Using
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first filter the element matches, e.g. with filters A
    ''' and B and a match on B only, 2; returns 0 when nothing matches or no filters are set.
    ''' </summary>
    Private Function GetImageIndex(ByVal xmlHobject As XmlElement) As Integer
        If m_exFilters Is Nothing Then Return 0
        Dim iCount As Integer = 0
        For Each xe As XmlElement In m_exFilters.SelectNodes("Filter")
            ' self::* makes the predicate test the element itself rather than its descendants.
            Dim sExpression As String = "self::*[" & xe.GetAttribute("expr") & "]"
            Dim xeMatch As XmlNode = xmlHobject.SelectSingleNode(sExpression)
            iCount += 1
            If Not xeMatch Is Nothing Then Return iCount
        Next xe
        Return 0
    End Function

    Public Sub ShowXml(ByVal nodeUI As ProcessingNodeUI, ByVal xmlViewTree As XmlElement)
        ShowXml(xmlViewTree, nodeUI.ProcNode.XmlIdName, nodeUI.ProcNode.OutputClassInfos, nodeUI.ProcNode.InputClassInfos)
    End Sub

    Public Sub ShowXml(ByVal xmlViewTree As XmlElement, ByVal xmlIdName As String, ByVal outputClassInfoCollection As ClassInfoCollection, ByVal inputClassInfoCollection As ClassInfoCollection)

        If m_exFilters Is Nothing Then
            LegendView.Hide()
            ToolBar1.Hide()
            Splitter1.Hide()
        End If
        m_outClInfo = outputClassInfoCollection
        m_inpClInfo = inputClassInfoCollection
        m_sXMLIDName = xmlIdName
        ' The root element itself gets no tree node; only its HObject children are added below.
        m_xeHObjectRoot = xmlViewTree.SelectSingleNode("//Hierarchy/HObject")
        ' Drops the old find list, which points into the previous document.
        m_xnlFindList = Nothing
        tvHier.Nodes.Clear()
        tvHier.ImageIndex = -1
        tvHier.SelectedImageIndex = -1
        AddNextHierLevel(m_xeHObjectRoot, tvHier.Nodes)
        If tvHier.Visible And tvHier.Nodes.Count > 0 Then
            tvHier.Nodes(0).Expand()
        End If
        If tvHier.Nodes.Count > 0 Then tvHier.SelectedNode = tvHier.Nodes(0)

        ' Rebuilds the find list for the current legend selection against the new document.
        RestoreObjList()
    End Sub

    Private Sub AddNextHierLevel(ByVal xeRoot As XmlElement, ByVal tnc As TreeNodeCollection)
        Dim ci As ClassInfoCollection
        For Each xeItem As XmlElement In xeRoot.SelectNodes("HObject")
            ' Chooses which class info collection decides whether the item is shown and how it is
            ' labelled.
            If m_inpClInfo Is Nothing Or xeItem.GetAttribute("MainTree") = "1" Then
                ci = m_outClInfo
            Else
                ci = m_inpClInfo
            End If
            Dim sClassName As String = xeItem.GetAttribute("Class")
            ' An item whose class is not in the chosen collection is skipped together with its
            ' whole subtree.
            If Not ci.Contains(sClassName) Then Continue For
            Dim sCaption As String = GetLabel4Hobject(xeItem, sClassName, ci)
            If m_ShowClassName Then
                sCaption = ci.Item(sClassName).ClassDescription & " : " & sCaption
            End If
            Dim tn As TreeNode = tnc.Add(sCaption)
            tn.Tag = xeItem

            tn.ImageIndex = GetImageIndex(xeItem)
            tn.SelectedImageIndex = tn.ImageIndex

            If m_htIDsFromLog.Contains(GetXmlIdValue(xeItem, m_sXMLIDName)) Then
                tn.ForeColor = System.Drawing.Color.Red
                tn.NodeFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, System.Drawing.FontStyle.Underline)
            End If
            ' A placeholder child whose Tag is the node itself marks children not yet loaded and
            ' gives the node its expand sign.
            If xeItem.SelectSingleNode("HObject") Is Nothing Then Continue For
            Dim t As TreeNode = tn.Nodes.Add("PlusMinus")
            t.Tag = t
        Next
    End Sub

    Private Shared Function GetLabel4Hobject(ByVal xml As XmlElement, ByVal className As String, ByVal ci As ClassInfoCollection) As String
        ' The label is the Value of the ObjectAttr named by the class's DescriptionFieldName, or
        ' an empty string if there is none; callers check that the class exists first.
        Dim sXpath As String = "ObjectAttr[@Name='" & ci(className).DescriptionFieldName & "']"
        Dim xmlAttr As XmlElement = xml.SelectSingleNode(sXpath)
        If Not xmlAttr Is Nothing Then Return xmlAttr.GetAttribute("Value")
        Return String.Empty
    End Function

    Private Function GetXmlElementByXmlId(ByVal xe As XmlElement, ByVal sXMLID As String) As XmlElement
        If xe Is Nothing Then Return Nothing
        ' With id name ID and value 42 this gives //HObject[ObjectAttr[@Name='ID' and
        ' @Value='42']], searched over the whole document.
        Dim sPath As String = "//HObject[ObjectAttr[@Name='" & m_sXMLIDName & "' and @Value='" & sXMLID & "']]"
        Return xe.SelectSingleNode(sPath)
    End Function

    ''' <summary>
    ''' Depth-first search comparing each node's Tag to the element; placeholder Tags are TreeNodes
    ''' and so never match.
    ''' </summary>
    Private Function FindNodeByHObject(ByVal xeHObject As XmlNode, ByVal treeNodes As TreeNodeCollection) As TreeNode
        If treeNodes Is Nothing Then Return Nothing
        For Each n As TreeNode In treeNodes
            If Object.Equals(n.Tag, xeHObject) Then Return n
            Dim nFound As TreeNode = FindNodeByHObject(xeHObject, n.Nodes)
            If Not nFound Is Nothing Then Return nFound
        Next

        Return Nothing
    End Function

    Private Function FindNodeByHObject(ByVal xeHObject As XmlNode) As TreeNode
        If xeHObject Is Nothing Then Return Nothing
        ' Needs at least one top-level node, and searches only the first one and its subtree.
        Dim tn As TreeNode = tvHier.Nodes(0)
        If Object.Equals(tn.Tag, xeHObject) Then Return tn
        tn = FindNodeByHObject(xeHObject, tn.Nodes)
        If tn Is Nothing Then Return Nothing
        ' Expands the found node, which also loads its children if they are still a placeholder.
        tn.Expand()
        Return tn
    End Function

    Private Sub tvHier_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHier.AfterSelect
        RaiseEvent Selected(sender, e)
    End Sub

    Private Sub tvHier_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvHier.BeforeExpand
        Dim tn As TreeNode = e.Node
        ' Acts only when the sole child is a placeholder, so each node loads its children once and
        ' later expands leave them alone.
        If tn.GetNodeCount(False) <> 1 Then Exit Sub
        Dim tnFirst As TreeNode = tn.FirstNode
        If Not tnFirst.Tag Is tnFirst Then Exit Sub
        tvHier.BeginUpdate()
        tnFirst.Remove()
        AddNextHierLevel(tn.Tag, tn.Nodes)
        tvHier.EndUpdate()
    End Sub

    Private Sub LegendView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LegendView.SelectedIndexChanged
        ' Choosing a legend item rebuilds the list and jumps to its first match; with no matches
        ' Item(0) returns Nothing and the setter leaves the selection as it is.
        RestoreObjList()
        If sender.SelectedItems.Count > 0 AndAlso Not m_xnlFindList Is Nothing Then
            m_iFindPosition = 0
            CurrentObjectByHobject = m_xnlFindList.Item(m_iFindPosition)
        End If
        ControlToolbarButtons()
    End Sub

    Private Sub RestoreObjList()
        If m_xeHObjectRoot Is Nothing Or LegendView.SelectedItems.Count <= 0 Then
            m_xnlFindList = Nothing
            Exit Sub
        End If
        ' The parentheses keep an "or" inside the filter from binding with the class condition,
        ' e.g. a or b becomes (a or b) and (...).
        Dim sFilterExpr As String = "(" & CStr(LegendView.SelectedItems(0).Tag) & ")"
        Dim sClassCondition As String = PrepareClassCondition(m_outClInfo)
        If Not m_inpClInfo Is Nothing Then
            sClassCondition &= " or " & PrepareClassCondition(m_inpClInfo)
        End If
        Dim sQuarry As String = "//HObject[" & sFilterExpr & " and (" & sClassCondition & ")]"
        ' The leading // searches the whole document, not only below the root element.
        m_xnlFindList = m_xeHObjectRoot.SelectNodes(sQuarry)
    End Sub

    Private Sub ControlToolbarButtons()
        ' With 3 matches at position 0, First and Previous are off and Next and Last are on; at
        ' position 2 it is the other way round.
        ToolBar1.Enabled = Not m_xnlFindList Is Nothing
        If ToolBar1.Enabled Then
            btnFindFirst.Enabled = Not (m_iFindPosition = 0)
            btnFindPrevious.Enabled = Not (m_iFindPosition = 0)
            btnFindNext.Enabled = (m_iFindPosition + 1) < m_xnlFindList.Count
            btnFindLast.Enabled = (m_iFindPosition + 1) < m_xnlFindList.Count
        End If
    End Sub

    Private Sub MoveToFirst()
        m_iFindPosition = 0
        CurrentObjectByHobject = m_xnlFindList.Item(m_iFindPosition)
        ControlToolbarButtons()
    End Sub

    Private Sub MoveToNext()
        ' The step moves stay in range only because ControlToolbarButtons disables buttons at the
        ' ends of the list.
        m_iFindPosition += 1
        CurrentObjectByHobject = m_xnlFindList.Item(m_iFindPosition)
        ControlToolbarButtons()
    End Sub

    Private Sub MoveToPrev()
        m_iFindPosition -= 1
        CurrentObjectByHobject = m_xnlFindList.Item(m_iFindPosition)
        ControlToolbarButtons()
    End Sub

    Private Sub MoveToLast()
        m_iFindPosition = m_xnlFindList.Count - 1
        CurrentObjectByHobject = m_xnlFindList.Item(m_iFindPosition)
        ControlToolbarButtons()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The button's index in the collection selects the move, in the order the images were
        ' loaded.
        Select Case sender.Buttons.IndexOf(e.Button)
            Case 0
                MoveToFirst()
            Case 1
                MoveToPrev()
            Case 2
                MoveToNext()
            Case 3
                MoveToLast()
        End Select
    End Sub

    Private Sub LegendView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles LegendView.Resize
        ' Keeps the single legend column as wide as the list after resizing.
        If LegendView.Columns.Count > 0 Then LegendView.Columns(0).Width = LegendView.ClientRectangle.Width
    End Sub


    ''' <summary>
    ''' Keys are compared with the values GetXmlIdValue returns for each element as tree nodes are
    ''' built.
    ''' </summary>
    Public Sub SetIdCollectionFromLog(idCollection As Hashtable)
        m_htIDsFromLog = idCollection
    End Sub
End Class
