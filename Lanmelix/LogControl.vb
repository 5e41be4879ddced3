' Shows the entries of an XML log in a read-only grid with an icon, object ID and message column,
' either all entries or only those for one current object. Init must run first: it binds the grid
' to a sorted DataView over a one-table DataSet. Later calls to SetCurrentObject, RefreshLog or a
' change of chCurrObj refill that table from the stored log element through XPath queries. The
' state of chCurrObj decides between filtered and full loading, and m_CurrSelectRow remembers the
' last selected row for both the selection code and the click handler, which raises SelectRow.
Imports System.Xml

Public Class LogControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_xeLog As XmlElement
    ''' <summary>
    ''' Name of the Attrib element whose Value holds an entry's object ID; an empty or missing name
    ''' makes Init hide the control and makes SetCurrentObject do nothing.
    ''' </summary>
    Private m_sXMLIDName As String
    Private m_sXMLID As String
    Private m_DataSet As DataSet
    ''' <summary>
    ''' Last selected row, kept so that re-selecting the same ID is skipped and the previous
    ''' highlight can be removed.
    ''' </summary>
    Private m_CurrSelectRow As New DataGridRow
    Private Const ICON_COLUMN_WIDTH = 26
    Private Const XMLID_COLUMN_WIDTH = 58

#Region " Data Grid "
    Friend WithEvents dgLog As New DataGridWithoutResizeColumn

    Public Event SelectRow As EventHandler(Of SelectRowEventArgs)

    ''' <summary>
    ''' Draws the Type column as an icon only and blocks editing and width changes.
    ''' </summary>
    Private Class DataGridIconOnlyColumn
        Inherits DataGridTextBoxColumn

        Private m_Icons As ImageList
        Private m_dg As DataGrid
        Private m_htImageListIndex As New Hashtable

        Public Sub New(ByVal icons As ImageList, ByVal dataGrid As DataGrid)
            m_Icons = icons
            m_dg = dataGrid
            ' Type text maps to an image index: Warning 0, Error 1, Info 2.
            m_htImageListIndex.Add("Warning", 0)
            m_htImageListIndex.Add("Error", 1)
            m_htImageListIndex.Add("Info", 2)
        End Sub

        Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
            Dim passPoint As PointF
            ' The 8-pixel offset centres an image 16 pixels wide, e.g. bounds X 0 and width 26
            ' give X = 0 + 13 - 8 = 5.
            passPoint.X = bounds.X + bounds.Width / 2 - 8
            passPoint.Y = bounds.Y
            g.FillRectangle(backBrush, bounds)
            g.DrawImage(m_Icons.Images.Item(GetImageIndex(rowNum)), passPoint)
        End Sub

        Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal readOnly1 As Boolean, ByVal displayText As String, ByVal cellIsVisible As Boolean)
        End Sub

        ''' <summary>
        ''' Reads the Type text in grid column 0 of the row and looks up its image index.
        ''' </summary>
        Private Function GetImageIndex(ByVal rowNumber As Integer) As Integer
            Return m_htImageListIndex.Item(m_dg.Item(rowNumber, 0))
        End Function

        ''' <summary>
        ''' Resets the width each time it changes, so the icon column stays 26 pixels.
        ''' </summary>
        Private Sub DataGridIconOnlyColumn_WidthChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.WidthChanged
            'don't let it change
            MyBase.Width = ICON_COLUMN_WIDTH

        End Sub
    End Class

    ''' <summary>
    ''' Text column whose empty Edit override keeps cells from opening an editor.
    ''' </summary>
    Private Class DataGridTextBoxColumnWithoutEdit
        Inherits DataGridTextBoxColumn
        Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal readOnly1 As Boolean, ByVal displayText As String, ByVal cellIsVisible As Boolean)

        End Sub
    End Class

    Private Class DataGridRow
        Private m_index As Integer
        Private m_xmlId As String

        Public Property XmlId() As String
            Get
                Return m_xmlId
            End Get
            Set(ByVal value As String)
                m_xmlId = value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return m_index
            End Get
            Set(ByVal value As Integer)
                m_index = value
            End Set
        End Property
    End Class

#End Region

    ''' <summary>
    ''' Stores the log and the ID attribute name; on a second call the grid is not added or rebuilt
    ''' again, so only the stored values change.
    ''' </summary>
    Public Sub Init(ByVal xmlLog As XmlElement, ByVal xmlIdName As String)
        m_xeLog = xmlLog
        m_sXMLIDName = xmlIdName
        ' A missing log or an empty ID name shows a message and hides the control instead of
        ' building the grid.
        If m_xeLog Is Nothing Or (m_sXMLIDName Is Nothing OrElse m_sXMLIDName.Length = 0) Then
            MessageBox.Show("Cannot show log - incomplete parameters.", "LANMELIX Log", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Hide()
            Exit Sub
        Else
            If Not Me.Controls.Contains(dgLog) Then
                Me.Controls.Add(dgLog)
                InitDataGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while hidden or before a valid ID name is set; otherwise stores the ID,
    ''' refilters when chCurrObj is checked, then highlights the matching row.
    ''' </summary>
    Public Sub SetCurrentObject(ByVal xmlId As String)
        If Not Me.Visible Then Exit Sub
        If m_sXMLIDName Is Nothing OrElse m_sXMLIDName.Length = 0 Then Exit Sub
        m_sXMLID = xmlId
        If chCurrObj.CheckState = CheckState.Checked Then
            ShowLogs4Object()
        End If
        SelectRowInDataGrid(xmlId)
    End Sub

    ''' <summary>
    ''' Reloads from the stored log using the mode chosen by chCurrObj.
    ''' </summary>
    Public Sub RefreshLog()
        If chCurrObj.CheckState = CheckState.Checked Then
            ShowLogs4Object()
        Else
            ShowAllLogs()
        End If
    End Sub

#Region " Select row in data grid "
    ''' <summary>
    ''' Scans the grid rows for the first row whose XMLID column equals the given ID and selects it;
    ''' when none matches, the stored selection is reset to an empty ID and index 0.
    ''' </summary>
    Private Sub SelectRowInDataGrid(ByVal sXMLID As String)
        Dim iCount, iR As Integer
        ' The count comes from the underlying table, while rows are read through the DataView
        ' sorted by XMLID.
        iCount = dgLog.DataSource.Table.Rows.Count()
        If dgLog.DataSource Is Nothing Or iCount = 0 Then Exit Sub
        ' An unchanged ID returns at once, leaving the current highlight as it is.
        If m_CurrSelectRow.XmlId = sXMLID Then Exit Sub 'Selected row is not changed

        dgLog.CurrentRowIndex = 0
        'Unselect current row and remove it from current object selection
        For iR = 0 To iCount - 1
            ' The previous row is unselected unless no row was recorded while the filtered view is
            ' shown.
            If m_CurrSelectRow.XmlId <> "" OrElse chCurrObj.CheckState <> CheckState.Checked Then
                dgLog.UnSelect(m_CurrSelectRow.Index)
            End If
            'It is row, which should be selected?
            If dgLog.Item(iR, 1) = sXMLID Then
                'Yes - make select
                m_CurrSelectRow.XmlId = sXMLID
                m_CurrSelectRow.Index = iR
                dgLog.Select(iR)
                dgLog.CurrentCell = New DataGridCell(iR, 0)
                Exit Sub
            End If
        Next

        ' No row matched the ID, so nothing counts as selected.
        m_CurrSelectRow.XmlId = ""
        m_CurrSelectRow.Index = 0

    End Sub
#End Region

#Region " Show log "
    ''' <summary>
    ''' Builds the style for the "Log" table: icon column, fixed-width XMLID column and a message
    ''' column filling the rest.
    ''' </summary>
    Private Sub SetTableStyle()
        Dim TableStyle1 As New DataGridTableStyle
        Dim TextColumn1 As New DataGridIconOnlyColumn(ilLog, dgLog)
        Dim TextColumn2 As New DataGridTextBoxColumnWithoutEdit
        TableStyle1.MappingName = "Log"
        TableStyle1.RowHeadersVisible = False

        TextColumn1.MappingName = "Type"
        TextColumn1.HeaderText = "!"
        TextColumn1.Width = ICON_COLUMN_WIDTH
        TableStyle1.GridColumnStyles.Add(TextColumn1)

        TextColumn2.MappingName = "XMLID"
        TextColumn2.HeaderText = "XMLID"
        TextColumn2.Width = XMLID_COLUMN_WIDTH
        TableStyle1.GridColumnStyles.Add(TextColumn2)

        TextColumn2 = New DataGridTextBoxColumnWithoutEdit
        TextColumn2.MappingName = "Message"
        TextColumn2.HeaderText = "Message"
        ' The 4 pixels leave room for borders, e.g. a 400-pixel grid gives 400 - 26 - 58 - 4 =
        ' 312.
        TextColumn2.Width = dgLog.Width - ICON_COLUMN_WIDTH - XMLID_COLUMN_WIDTH - 4
        TableStyle1.GridColumnStyles.Add(TextColumn2)

        dgLog.TableStyles.Clear()
        dgLog.TableStyles.Add(TableStyle1)

    End Sub

    ''' <summary>
    ''' Adds one row per node matched by sXPath under the log element: the given type text, the
    ''' object ID and the node's InnerText as message.
    ''' </summary>
    Private Sub Append2DG(ByVal sXPath As String, ByVal sAppendText As String)
        Dim xnList As XmlNodeList
        Dim xeTmp As XmlElement
        Dim xeXMLID As XmlElement
        ' Reused for each node; Rows.Add copies the values into a new DataRow.
        Dim Row(2) As String

        If m_xeLog Is Nothing Then Exit Sub
        Row(0) = sAppendText
        xnList = m_xeLog.SelectNodes(sXPath)
        For Each xeTmp In xnList
            Row(2) = xeTmp.InnerText
            ' The ID is the Value of the first descendant Attrib whose Name is the ID name; an
            ' entry without it gets an empty ID.
            xeXMLID = xeTmp.SelectSingleNode(".//Attrib[@Name='" & m_sXMLIDName & "']")
            If Not xeXMLID Is Nothing Then
                Row(1) = xeXMLID.GetAttribute("Value")
            Else
                Row(1) = ""
            End If
            m_DataSet.Tables("Log").Rows.Add(Row)
        Next
        ' Re-enables the grid's vertical scroll bar when it is shown.
        EnableScrollBarIfVisible(dgLog)
    End Sub

    Private Shared Sub EnableScrollBarIfVisible(ByVal aControl As Control)
        For Each cTmp As Control In aControl.Controls
            If cTmp.GetType Is GetType(VScrollBar) Then
                If cTmp.Visible Then
                    cTmp.Enabled = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the "Log" table with three text columns, wraps it in a DataSet, applies the style
    ''' and binds the grid to a view sorted by XMLID, then docks the grid under the title label.
    ''' </summary>
    Private Sub InitDataGrid()
        Dim table As New DataTable()
        table.Locale = System.Globalization.CultureInfo.CurrentCulture
        table.TableName = "Log"

        table.Columns.Add("Type")
        table.Columns.Add("XMLID")
        table.Columns.Add("Message")

        m_DataSet = New DataSet()
        m_DataSet.Locale = System.Globalization.CultureInfo.CurrentCulture
        m_DataSet.Tables.Add(table)

        SetTableStyle()

        ' The grid is bound to this view, so displayed rows follow XMLID order, not the Error,
        ' Warning, Info order in which they are added.
        Dim dv As New DataView(m_DataSet.Tables.Item("Log"))
        dv.Sort = "XMLID"
        dgLog.DataSource = dv

        dgLog.AllowNavigation = True
        dgLog.AllowSorting = True
        dgLog.ReadOnly = True
        dgLog.CaptionVisible = False
        dgLog.RowHeadersVisible = False
        dgLog.TabIndex = 5

        dgLog.Height = Me.Height - labTitle.Height
        dgLog.Width = Me.Width
        dgLog.Location = New Point(0, labTitle.Height)
        dgLog.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        dgLog.Dock = DockStyle.Bottom
        dgLog.BackgroundColor = Color.White
        dgLog.Show()
    End Sub

    ''' <summary>
    ''' Refills the table with Error, Warning and Info entries that belong to the current object.
    ''' </summary>
    Private Sub ShowLogs4Object()
        Dim sXPath As String
        Dim tmpDataView As DataView
        ' Appended to each element name, e.g. "Error[Object/Attrib/@Name='ID' and
        ' Object/Attrib/@Value='42']" for name ID and object 42.
        sXPath = "[Object/Attrib/@Name='" & m_sXMLIDName & "' and Object/Attrib/@Value='" & m_sXMLID & "']"
        If Not m_DataSet Is Nothing Then
            tmpDataView = dgLog.DataSource
            ' The grid is unbound while the table is cleared and refilled, then bound to the same
            ' view again so its sort stays.
            dgLog.DataSource = Nothing
            m_DataSet.Tables("Log").Clear()
            Append2DG("Error" & sXPath, "Error")
            Append2DG("Warning" & sXPath, "Warning")
            Append2DG("Info" & sXPath, "Info")
            dgLog.DataSource = tmpDataView

            ' Moves the current row to the top when the refilled view has rows.
            If tmpDataView.Count > 0 Then dgLog.CurrentRowIndex = 0
        End If
        ResizeMessageColumn()
    End Sub

    ''' <summary>
    ''' Same refill as ShowLogs4Object but with no filter, so every Error, Warning and Info entry is
    ''' loaded.
    ''' </summary>
    Private Sub ShowAllLogs()
        If Not m_DataSet Is Nothing Then
            Dim tmpDataView As DataView
            tmpDataView = dgLog.DataSource
            dgLog.DataSource = Nothing
            m_DataSet.Tables("Log").Clear()
            Append2DG("Error", "Error")
            Append2DG("Warning", "Warning")
            Append2DG("Info", "Info")
            dgLog.DataSource = tmpDataView

            If tmpDataView.Count > 0 Then dgLog.CurrentRowIndex = 0
        End If
        ResizeMessageColumn()
    End Sub

    ''' <summary>
    ''' Fits the message column to the grid width, leaving space for the vertical scroll bar when
    ''' the table holds more than two rows.
    ''' </summary>
    Private Sub ResizeMessageColumn()
        If dgLog.TableStyles.Contains("Log") Then
            If dgLog.DataSource.Table.Rows.Count > 2 Then
                ' E.g. width 400 and a 17-pixel scroll bar give 400 - 17 - 26 - 58 - 4 = 295;
                ' otherwise 312.
                dgLog.TableStyles.Item("Log").GridColumnStyles("Message").Width = dgLog.Width - SystemInformation.VerticalScrollBarWidth - ICON_COLUMN_WIDTH - XMLID_COLUMN_WIDTH - 4
            Else
                dgLog.TableStyles.Item("Log").GridColumnStyles("Message").Width = dgLog.Width - ICON_COLUMN_WIDTH - XMLID_COLUMN_WIDTH - 4
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Checked loads the filtered entries, unchecked loads all; the indeterminate state reloads
    ''' nothing.
    ''' </summary>
    Private Sub chCurrObj_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chCurrObj.CheckStateChanged
        If chCurrObj.CheckState = CheckState.Checked Then
            ShowLogs4Object()
            m_CurrSelectRow.Index = 0
        ElseIf chCurrObj.CheckState = CheckState.Unchecked Then
            ShowAllLogs()
        End If
    End Sub

    Private Sub ucLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeMessageColumn()
    End Sub

    ''' <summary>
    ''' Shows the text of the cell under the mouse as a tooltip and clears tooltips elsewhere.
    ''' </summary>
    Private Sub dgLog_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgLog.MouseMove
        Dim hit As DataGrid.HitTestInfo = dgLog.HitTest(e.X, e.Y)
        If hit.Type = DataGrid.HitTestType.Cell Then
            Dim strText As String = dgLog.Item(hit.Row, hit.Column).ToString
            ttLog.SetToolTip(dgLog, strText)
        Else
            ttLog.RemoveAll()
        End If
    End Sub

    Private Sub dgLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgLog.Click
        Dim xmlId As String
        Dim e2Send As SelectRowEventArgs
        Dim hti As DataGrid.HitTestInfo
        Dim point As Point
        ' The mouse position is taken in this control's coordinates and shifted by the grid's top
        ' so the hit test uses grid coordinates.
        point = Me.PointToClient(New Point(Control.MousePosition.X, Control.MousePosition.Y))
        ' The point is moved up by the grid's current top to get grid coordinates.
        point.Y -= dgLog.Top
        hti = dgLog.HitTest(point.X, point.Y)

        If hti.Type = DataGrid.HitTestType.Cell Then
            dgLog.CurrentCell = New DataGridCell(hti.Row, hti.Column)

            ' Only in the full view does a click record the row and raise SelectRow; a row with an
            ' empty ID, or any row in the filtered view, is only highlighted.
            If chCurrObj.CheckState = CheckState.Unchecked Then
                m_CurrSelectRow.XmlId = dgLog.Item(hti.Row, 1)
                m_CurrSelectRow.Index = hti.Row

                If m_CurrSelectRow.XmlId <> "" Then
                    e2Send = New SelectRowEventArgs(m_CurrSelectRow.XmlId, m_CurrSelectRow.Index)
                    RaiseEvent SelectRow(Me, e2Send)
                Else
                    dgLog.Select(hti.Row)
                End If
            Else
                dgLog.Select(hti.Row)
            End If
        End If
    End Sub

End Class
