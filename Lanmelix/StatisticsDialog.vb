Imports System.IO
Imports System
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Data
Imports System.Windows.Forms
Imports Torvirio.Lanmelix.Base

''' <summary>
''' Dialog for statistics that displays statistics about hunt/hunt
''' from Statistics.xml and provides saving that info as HTML or CVS
''' </summary>
Public Class StatisticsDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private m_DataSet As DataSet
    Private m_TempTable As DataTable
    ''' <summary>
    ''' Indices of Node rows whose Errors or Warnings cell is not "0".
    ''' </summary>
    Private m_alRowsWithData As New System.Collections.ArrayList()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Sets table style for node grid (hides id columns)
    ''' </summary>
    Private Sub FormatNodeTableCells()
        Dim dtNodes As DataTable = m_DataSet.Tables("Node")
        Dim i As Int32
        Dim tsNodes As New DataGridTableStyle()
        tsNodes.MappingName = dtNodes.TableName
        For i = 0 To dtNodes.Columns.Count - 1
            Dim csColumn As New DataGridTextBoxColumn()
            ' Node_Id and Statistic_Id are the relation key columns ReadXml generates for nested
            ' elements. They carry no statistics.
            If (dtNodes.Columns(i).ColumnName <> "Node_Id" AndAlso dtNodes.Columns(i).ColumnName <> "Statistic_Id") Then
                csColumn.MappingName = dtNodes.Columns(i).ColumnName
                csColumn.HeaderText = dtNodes.Columns(i).ColumnName
                If (dtNodes.Columns(i).ColumnName = "Name") Then
                    csColumn.Width = 150
                Else
                    csColumn.Width = 75
                End If
                tsNodes.GridColumnStyles.Add(csColumn)
            End If
        Next
        tsNodes.RowHeadersVisible = False
        tsNodes.ReadOnly = True
        tsNodes.AllowSorting = False
        tsNodes.SelectionBackColor = Color.Beige
        tsNodes.SelectionForeColor = Color.Black
        ' The designer style already maps "Node", and the collection refuses a second style with
        ' the same MappingName, so it is cleared first.
        dgNodes.TableStyles.Clear()
        dgNodes.TableStyles.Add(tsNodes)
    End Sub

    ''' <summary>
    ''' Checks if row is already marked as row with data
    ''' </summary>
    Private Function IsRowInColl(iRow As Int32) As Boolean
        Return m_alRowsWithData.Contains(iRow)
    End Function

    ''' <summary>
    ''' Collects rows of node table that have any errors or warnings
    ''' </summary>
    Private Sub CheckNodeTableForData()
        For iRow As Int32 = 0 To m_DataSet.Tables("Node").Rows.Count - 1
            For iCol As Int32 = 1 To 2
                ' Cells are compared as strings with "0". IsRowInColl keeps a row from being added
                ' twice when both Errors and Warnings are nonzero.
                If (dgNodes(iRow, iCol) <> "0" AndAlso Not IsRowInColl(iRow)) Then
                    m_alRowsWithData.Add(iRow)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Must be called before the form loads. The Load handler reads m_xdReports and m_htAllClasses
    ''' to decide on the report tabs and fill them.
    ''' </summary>
    Public Sub Init(statistics As XmlDocument, reports As XmlDocument, classes As Hashtable)
        m_xdStatistics = statistics
        m_xdReports = reports
        m_htAllClasses = classes

        ' calls when real data present - hunt/hunt happened
        m_DataSet = New DataSet
        m_DataSet.Locale = CultureInfo.CurrentCulture
        FillStatisticsGrid()
    End Sub

    ''' <summary>
    ''' Fill statistics for nodes from statistics XmlDocument
    ''' </summary>
    Public Sub FillStatisticsGrid()
        Dim xnr As New XmlNodeReader(m_xdStatistics)
        ' ReadXml infers the schema from the document. The statistics XML must contain Node
        ' elements, or Tables("Node") is Nothing and the binding and formatting steps fail.
        m_DataSet.ReadXml(xnr)
        dgNodes.SetDataBinding(m_DataSet, "Node")

        ' This must run before FormatNodeTableCells. It reads cells by grid column position while
        ' the designer table style is still in effect, where columns 1 and 2 are Errors and
        ' Warnings.
        CheckNodeTableForData()
        FormatNodeTableCells()

        ' checks if messages are present
        If (Not m_DataSet.Tables("Message") Is Nothing) Then
            ' Clone copies only the schema. TempTable starts empty and is refilled with the
            ' selected node's messages on each click.
            m_TempTable = m_DataSet.Tables("Message").Clone()
            m_TempTable.TableName = "TempTable"
            m_DataSet.Tables.Add(m_TempTable)
        Else
            ' An empty placeholder named Message, so later lookups of Tables("Message") do not
            ' return Nothing.
            m_TempTable = New DataTable
            m_TempTable.Locale = CultureInfo.CurrentCulture
            m_TempTable.TableName = "Message"
            m_DataSet.Tables.Add(m_TempTable)
        End If
    End Sub

    ''' <summary>
    ''' Checks if table is empty
    ''' </summary>
    Private Shared Function IsTableEmpty(table As DataTable) As Boolean
        IsTableEmpty = (table.Rows.Count = 0)
    End Function

    Private m_xdStatistics As XmlDocument
    Private m_xdReports As XmlDocument
    Private m_htAllClasses As Hashtable

    ''' <summary>
    ''' Sets datasource for messages based on currently selected node in Node collection
    ''' </summary>
    Private Sub SetDataForMessages(iRow As Int32)
        Dim iternalMessages As DataTable = m_DataSet.Tables("Message")
        Dim nodes As DataTable = m_DataSet.Tables("Node")
        Dim sRelationColumn As String

        ' The last row of the Node table is taken as the sum row. It has no messages of its own,
        ' so it shows the whole Message table instead of a filtered copy.
        If (iRow = nodes.Rows.Count - 1) Then
            ' ... we have sum message row which has no children
            If (Not IsTableEmpty(m_DataSet.Tables("Message"))) Then
                dgMessage.SetDataBinding(m_DataSet, "Message")
                dgMessage.ColumnHeadersVisible = True
            Else
                dgMessage.ColumnHeadersVisible = False
            End If
        Else
            ' When the statistics XML had no Message elements, FillStatisticsGrid added an empty
            ' table named Message, so this branch is skipped and TempTable is never touched.
            If (Not IsTableEmpty(iternalMessages)) Then
                ' ... clear current rows
                m_TempTable.Clear()

                ' ... at this moment I assume that my message table has only one relation
                sRelationColumn = iternalMessages.ParentRelations(0).ParentColumns(0).ColumnName

                Dim rowMy As DataRow
                For Each rowMy In iternalMessages.Rows
                    ' ... we have a relation node/message so filter messages
                    If (rowMy(sRelationColumn) = nodes.Rows(iRow)(sRelationColumn)) Then
                        Dim drNew As DataRow
                        drNew = m_TempTable.NewRow()

                        Dim myArray As Array
                        ' TempTable is a schema Clone of Message, so its columns have the same
                        ' order and the values can be copied by position.
                        myArray = rowMy.ItemArray.Clone()

                        drNew.ItemArray = myArray
                        m_TempTable.Rows.Add(drNew)
                    End If
                Next

                m_DataSet.Tables.Remove("TempTable")
                m_DataSet.Tables.Add(m_TempTable)
                dgMessage.SetDataBinding(m_DataSet, "TempTable")
                ' Headers are hidden when the selected node has no messages.
                dgMessage.ColumnHeadersVisible = Not IsTableEmpty(m_TempTable)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mouse down event for node grid
    ''' </summary>
    Private Sub dgNodes_MouseDown(sender As [Object], e As MouseEventArgs) Handles dgNodes.MouseDown
        Dim dgMy As DataGrid = DirectCast(sender, DataGrid)
        ' hit data
        Dim htiMy As DataGrid.HitTestInfo = dgMy.HitTest(e.X, e.Y)
        ' Only hits on data cells load messages. Clicks on the caption or headers are ignored.
        If (htiMy.Type = DataGrid.HitTestType.Cell) Then
            SetDataForMessages(htiMy.Row)
        End If
    End Sub

    ''' <summary>
    ''' Mouse up event for inteligent process of selecting rows
    ''' </summary>
    Private Sub dgNodes_MouseUp(sender As [Object], e As MouseEventArgs) Handles dgNodes.MouseUp
        Dim pMy As New Point(e.X, e.Y)
        Dim htiMy As DataGrid.HitTestInfo = dgNodes.HitTest(pMy)
        If (htiMy.Type = DataGrid.HitTestType.Cell) Then
            ' Selects the whole row on release so the highlight matches the node whose messages
            ' are shown.
            dgNodes.CurrentCell = New DataGridCell(htiMy.Row, htiMy.Column)
            dgNodes.Select(htiMy.Row)
        End If
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' Closing - garbage will collect
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mouse up event for inteligent process of selecting rows
    ''' </summary>
    Private Sub dgMessage_MouseUp(sender As [Object], e As MouseEventArgs) Handles dgMessage.MouseUp
        Dim pMy As New Point(e.X, e.Y)
        Dim htiMy As DataGrid.HitTestInfo = dgMessage.HitTest(pMy)
        If (htiMy.Type = DataGrid.HitTestType.Cell) Then
            dgMessage.CurrentCell = New DataGridCell(htiMy.Row, htiMy.Column)
            dgMessage.Select(htiMy.Row)
        End If
    End Sub

    ''' <summary>
    ''' Save current report of statistic
    ''' </summary>
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        ' Locate to module
        SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(GetType(CommonUI).Assembly.Location)

        ' Based by tab selection set file name
        Select Case tabStatsAndReports.SelectedIndex
            ' Indices follow the tab order set in the designer: Statistics, Added Objects, Deleted
            ' Objects.
            Case 0 ' statistics
                ' The name has no extension. The save dialog adds the one belonging to the chosen
                ' filter.
                SaveFileDialog1.FileName = "statistics"
                SaveFileDialog1.Filter = "XML files (*.xml)|*.xml|HTML files (*.html)|*.html"
            Case 1 ' added objects
                SaveFileDialog1.FileName = "addedobjects"
                SaveFileDialog1.Filter = "XML files (*.xml)|*.xml|HTML files (*.html)|*.html|CSV files (*.csv)|*.csv"
            Case 2 ' deleted objects
                SaveFileDialog1.FileName = "deletedobjects"
                SaveFileDialog1.Filter = "XML files (*.xml)|*.xml|HTML files (*.html)|*.html|CSV files (*.csv)|*.csv"
            Case Else
                ' do nothing
        End Select

        ' Display the dialog
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
            Dim xdTempRep As XmlDocument
            Dim xnTempNode As XmlNode

            Select Case tabStatsAndReports.SelectedIndex
                Case 0 ' statistics
                    Dim sStatsExt As String
                    sStatsExt = Path.GetExtension(SaveFileDialog1.FileName)

                    ' Extensions are compared case-sensitively. Any extension other than the
                    ' listed ones matches no branch and no file is written.
                    If (sStatsExt = ".xml") Then
                        m_xdStatistics.Save(SaveFileDialog1.FileName)
                    ElseIf (sStatsExt = ".html") Then
                        GenerateHtml(SaveFileDialog1.FileName, m_xdStatistics, "stattohtml.xsl")
                    End If
                Case 1 ' added objects
                    ' We know how to save that report in three ways - HTML, CSV and XML
                    ' so manipulate accordingly on extension

                    Dim sAddedObjectsExt As String
                    sAddedObjectsExt = Path.GetExtension(SaveFileDialog1.FileName)
                    If (sAddedObjectsExt = ".xml") Then
                        xdTempRep = New XmlDocument()
                        ' ImportNode with deep = True copies the subtree into the new document.
                        ' The Classes element added later therefore stays out of m_xdReports. The
                        ' reports document must contain an AddedObjects element.
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//AddedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        xdTempRep.Save(SaveFileDialog1.FileName)
                    ElseIf (sAddedObjectsExt = ".html") Then
                        xdTempRep = New XmlDocument()
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//AddedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        AddCollumnsNamesToXD(xdTempRep, "AddedObjects")
                        GenerateHtml(SaveFileDialog1.FileName, xdTempRep, "reportstohtml.xsl")
                    ElseIf (sAddedObjectsExt = ".csv") Then
                        xdTempRep = New XmlDocument()
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//AddedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        AddCollumnsNamesToXD(xdTempRep, "AddedObjects")
                        GenerateCsv(SaveFileDialog1.FileName, xdTempRep, "reportstocsv.xsl")
                    End If
                Case 2 ' deleted objects
                    Dim sDeletedObjectsExt As String
                    sDeletedObjectsExt = Path.GetExtension(SaveFileDialog1.FileName)
                    If (sDeletedObjectsExt = ".xml") Then
                        xdTempRep = New XmlDocument()
                        ' The reports document must contain a DeletedObjects element.
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//DeletedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        xdTempRep.Save(SaveFileDialog1.FileName)
                    ElseIf (sDeletedObjectsExt = ".html") Then
                        xdTempRep = New XmlDocument()
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//DeletedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        AddCollumnsNamesToXD(xdTempRep, "DeletedObjects")
                        GenerateHtml(SaveFileDialog1.FileName, xdTempRep, "reportstohtml.xsl")
                    ElseIf (sDeletedObjectsExt = ".csv") Then
                        xdTempRep = New XmlDocument()
                        xnTempNode = xdTempRep.ImportNode(m_xdReports.SelectSingleNode("//DeletedObjects"), True)
                        xdTempRep.AppendChild(xnTempNode)
                        AddCollumnsNamesToXD(xdTempRep, "DeletedObjects")
                        GenerateCsv(SaveFileDialog1.FileName, xdTempRep, "reportstocsv.xsl")
                    End If
                Case Else
                    ' do nothing
            End Select

        End If
    End Sub


    Private Sub AddCollumnsNamesToXD(ByRef xd As XmlDocument, sRootNode As String)
        ' retrieve (add - if not exists) classes information
        Dim xeClasses As XmlElement = xd.CreateElement("Classes")
        Dim xel As XmlElement

        ' This is needed for adding classes as collumn names for xml. 
        ' Both HTML and CSV gets column names based on number of Objects in report
        ' but we still want to get classes even if we don't have that many objects (example: no deleted objects).
        Dim xaClassAttr As XmlAttribute
        ' Classes goes under the report root so both stylesheets can read column names even when
        ' the report has no objects.
        xd.SelectSingleNode(sRootNode).AppendChild(xeClasses)
        ' Class names are looked up by the string keys "1" through Count, in that order, which
        ' matches the column order used by SetCollumns.
        For i As Integer = 1 To m_htAllClasses.Count
            xel = xd.CreateElement("Class")
            xaClassAttr = xd.CreateAttribute("Name")
            xaClassAttr.Value = CStr(m_htAllClasses(CStr(i)))
            xel.Attributes.Append(xaClassAttr)

            xeClasses.AppendChild(xel)
        Next
    End Sub

    ''' <summary>
    ''' Fill list views for added and deleted objects
    ''' </summary>
    Private Sub FillLists()
        ' First, set column names (one for each class)
        SetCollumns(lvAdded)
        FillList(lvAdded, "//AddedObjects/ObjectWithAncestors")

        ' First, set column names (one for each class)
        SetCollumns(lvDeleted)
        FillList(lvDeleted, "//DeletedObjects/ObjectWithAncestors")
    End Sub

    ''' <summary>
    ''' Fill list view with nodes for given xPath and given listview
    ''' It depend on numbers (XPath) and classes (Hashtable)
    ''' </summary>
    Private Sub FillList(lv As ListView, sXPath As String)
        ' filling listview with all messages regardless of classification
        ' so we have N lines (N - number of selected object_id in XPath query) containing X objects (X = hash.Count)
        Dim lvItem As ListViewItem
        ' One cell per class. An ObjectWithAncestors with more Object children than there are
        ' classes throws when the index passes the array bound.
        Dim lstString(m_htAllClasses.Count - 1) As String
        For Each nodeMy As XmlNode In m_xdReports.SelectNodes(sXPath)
            For i As Int32 = 0 To m_htAllClasses.Count - 1
                ' The array is reused across rows, so it is blanked each time. Otherwise cells
                ' from an earlier, longer row would carry over.
                lstString(i) = ""
            Next

            Dim iIndexNode As Int32 = 0
            For Each ndChild As XmlNode In nodeMy.SelectNodes("Object")
                ' Every Object needs a Description attribute. A missing one throws here.
                lstString(iIndexNode) = ndChild.Attributes("Description").Value
                iIndexNode += 1
            Next

            lvItem = New ListViewItem(lstString)
            lv.Items.Add(lvItem)
        Next
    End Sub

    ''' <summary>
    ''' Sets adding columns for lv listview
    ''' </summary>
    Private Sub SetCollumns(lv As ListView)
        Dim ch As ColumnHeader
        ' Column width is the list width minus 6, split evenly over the classes. For example, (456
        ' - 6) / 4 = 112.5, and CType rounds that to 112. With zero classes the division gives
        ' Infinity and the conversion throws OverflowException.
        Dim iWidth As Int32 = CType((lv.Width - 6) / m_htAllClasses.Count, Int32)
        For i As Integer = 1 To m_htAllClasses.Count
            ch = New ColumnHeader()
            ch.Text = CType(m_htAllClasses(CStr(i)), String)
            ch.Width = iWidth
            lv.Columns.Add(ch)
        Next
    End Sub

#Region "Save statistics/reports as HTML/CSV"

    ''' <summary>
    ''' Generates html file from XML file based on information present in XSL file
    ''' </summary>
    ''' <param name="outputName">Full path file name for output</param>
    ''' <param name="xd">XML document used as start point</param>
    ''' <param name="xslFile">XSL file which is stylesheet (must exists in location and match XML)</param>
    Private Shared Sub GenerateHtml(outputName As String, xd As XmlDocument, xslFile As String)
        Dim htmlDoc As New XmlDocument
        Dim xnrMy As New XmlNodeReader(xd)
        Dim xpndMy As New XPathDocument(xnrMy)
        Dim sbMy As New StringBuilder()
        Dim xwMy As XmlWriter = XmlWriter.Create(sbMy)

        Dim xslt As XslCompiledTransform = Misc.SafeLoadXsl(xslFile)
        ' The stylesheet is looked up by file name in the directory of the assembly that holds
        ' Misc.
        xslt.Load(Path.Combine(Path.GetDirectoryName(GetType(Misc).Assembly.Location), xslFile))

        xslt.Transform(xpndMy, xwMy)
        xwMy.Close()
        ' The transform output is parsed again as XML, so the stylesheet must emit well-formed
        ' markup or this line throws.
        htmlDoc.LoadXml(sbMy.ToString())
        htmlDoc.Save(Path.GetFullPath(outputName))
    End Sub

    ''' <summary>
    ''' Generates comma separated values file from XML based on information in XSL and install on outputName
    ''' </summary>
    Private Shared Sub GenerateCsv(outputName As String, xd As XmlDocument, xslFile As String)
        Dim xws As New XmlWriterSettings
        Dim xnrMy As New XmlNodeReader(xd)
        Dim xpndMy As New XPathDocument(xnrMy)

        Dim xslt As XslCompiledTransform = Misc.SafeLoadXsl(xslFile)
        xslt.Load(Path.Combine(Path.GetDirectoryName(GetType(Misc).Assembly.Location), xslFile))

        ' The CSV file is written as UTF-16 little-endian text.
        xws = xslt.OutputSettings.Clone()
        xws.Encoding = System.Text.Encoding.Unicode
        ' Creating the writer on a path overwrites any existing file there.
        Dim xwMy As XmlWriter = XmlWriter.Create(Path.GetFullPath(outputName), xws)
        xslt.Transform(xpndMy, xwMy)
        xwMy.Close()
    End Sub

#End Region

    Private Sub dlgStatistics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without a reports document the Added and Deleted tabs are removed, so the save handler
        ' only ever sees index 0.
        If (m_xdReports Is Nothing) Then
            tabStatsAndReports.Controls.Remove(tabAdded)
            tabStatsAndReports.Controls.Remove(tabDeleted)
        Else
            FillLists()
        End If
    End Sub
End Class
