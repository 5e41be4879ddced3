' Shows a chooser dialog for when several candidate HObjects could match one input object. Init
' must run before the form is shown. It stores the candidate list, fills the input-object
' attribute view from XML, lists each candidate by its ID field value, then sizes the columns.
' Selecting a row exports that candidate to XML and shows its attributes. OK stores the chosen
' candidate in FoundHobject and closes with DialogResult.OK. Row positions in lvMatchObject are
' used directly as indexes into the stored list, so both must stay in the same order.
Imports DalriLio
Imports System.Xml
Imports MSXML2
Imports Torvirio.Lanmelix.Base

Public Class MatchObjects
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rows that fit without a vertical scroll bar. Above this count, column widths leave room for
    ''' the scroll bar.
    ''' </summary>
    Const NUMBER_ROWS As Integer = 7

    ''' <summary>
    ''' Set only by the OK handler, so it stays Nothing when the user cancels.
    ''' </summary>
    Private m_FoundHObj As HObject
    Private m_alHObjs As ArrayList

    <CLSCompliant(False)> _
    Public Property FoundHobject() As HObject
        Get
            Return m_FoundHObj
        End Get
        Set(ByVal Value As HObject)
            m_FoundHObj = Value
        End Set
    End Property

    ''' <summary>
    ''' The candidate list is kept by reference and indexed later by row position.
    ''' </summary>
    Public Sub Init(ByVal hobjectCollection As ArrayList, ByVal className As String, _
                    ByVal xmlInputHobject As XmlElement, ByVal idFieldName As String, ByVal matchedObjectsCollection As ArrayList)
        m_alHObjs = hobjectCollection
        lblHead.Text = "LANMELIX found in HyperDoc more then one object to match. Choose one or click 'Cancel' button."
        lblClass.Text = className

        Add2LvInputObj(xmlInputHobject, matchedObjectsCollection)
        Add2LvMatchObj(idFieldName)

        InitLV(idFieldName)
    End Sub

    ''' <summary>
    ''' Column 0 takes the full view width minus a 4-pixel margin, and also minus the scroll bar
    ''' width when there are more rows than NUMBER_ROWS.
    ''' </summary>
    Private Sub InitLV(ByVal sIDFieldName As String)
        Const COLUMN_MARGIN As Integer = 4
        If lvMatchObject.Items.Count > NUMBER_ROWS Then
            lvMatchObject.Columns(0).Width = lvMatchObject.Width - SystemInformation.VerticalScrollBarWidth - COLUMN_MARGIN
        Else
            lvMatchObject.Columns(0).Width = lvMatchObject.Width - COLUMN_MARGIN
        End If
        lvMatchObject.Columns(0).Text = sIDFieldName

        SetColumnWidthForAttributes(lvInputObjAttr)
        SetColumnWidthForAttributes(lvAttribs)
    End Sub

    ''' <summary>
    ''' Splits the view evenly between the name and value columns. Example: with width 300, a scroll
    ''' bar of 17 and more than seven rows, 150 - 8.5 - 4 = 137.5, which the Integer assignment
    ''' rounds to 138. With fewer rows each column gets 146.
    ''' </summary>
    Private Shared Sub SetColumnWidthForAttributes(ByVal lv As ListView)
        Const SCROLLBARWIDTH_DIVISOR As Integer = 2
        Dim iWidth As Integer
        If lv.Items.Count > NUMBER_ROWS Then
            iWidth = (lv.Width / 2) - (SystemInformation.VerticalScrollBarWidth / SCROLLBARWIDTH_DIVISOR) - 4
        Else
            iWidth = (lv.Width / 2) - 4
        End If
        lv.Columns(0).Width = iWidth
        lv.Columns(1).Width = iWidth
    End Sub

    ''' <summary>
    ''' Each ObjectAttr child needs Name and Value attributes. Rows whose name is contained in
    ''' alMatch are coloured blue.
    ''' </summary>
    Private Sub Add2LvInputObj(ByVal xeInputHO As XmlElement, ByVal alMatch As ArrayList)
        Dim saAttValue(1) As String
        For Each xn As XmlNode In xeInputHO.SelectNodes("ObjectAttr")
            saAttValue(0) = xn.Attributes("Name").Value
            saAttValue(1) = xn.Attributes("Value").Value
            Dim lvi As ListViewItem = New ListViewItem(saAttValue)
            If alMatch.Contains(saAttValue(0)) Then
                lvi.ForeColor = Color.Blue
            End If
            lvInputObjAttr.Items.Add(lvi)
        Next
    End Sub

    Private Sub Add2LvMatchObj(ByVal sIDFieldName As String)
        Dim bFlag As Boolean
        Dim ho As HObject
        Dim lvi As ListViewItem
        Dim sa(0) As String
        ' Adds one row per candidate in list order, so a row's index equals its candidate's index
        ' in m_alHObjs.
        For Each ho In m_alHObjs
            sa(0) = ho.GetDBObject.GetAttrVal(sIDFieldName, bFlag).GetCurrValue
            lvi = New ListViewItem(sa)
            lvMatchObject.Items.Add(lvi)
        Next
    End Sub

    Private Sub FillAtribsLV(ByVal ho As HObject)
        Dim saAttValue(1) As String
        ' Cleared first so that changing the selection replaces the rows instead of appending to
        ' them.
        lvAttribs.Items.Clear()
        Dim xe As XmlElement = GetXmlFromHobject(ho)
        For Each xn As XmlNode In xe.SelectNodes("ObjectAttr")
            saAttValue(0) = xn.Attributes("Name").Value
            saAttValue(1) = xn.Attributes("Value").Value
            Dim lvi As ListViewItem = New ListViewItem(saAttValue)
            lvAttribs.Items.Add(lvi)
        Next
    End Sub

    ''' <summary>
    ''' Exports the HObject into a new MSXML document under RootElem, converts that document to a
    ''' .NET DOM and returns the first HObject element. FillAtribsLV reads that element's ObjectAttr
    ''' children.
    ''' </summary>
    Private Shared Function GetXmlFromHobject(ByVal hobject As HObject) As XmlElement
        Dim xDom As New DOMDocument30
        Dim n As IXMLDOMElement = xDom.createElement("RootElem")
        xDom.appendChild(n)
        hobject.ExportToXMLEx(n, ObjectExportModeEnum.objectExportXML, Reflection.Missing.Value)
        Return Torvirio.Lanmelix.Base.Misc.ConvertMSXmlToNet(xDom).SelectSingleNode("//HObject")
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Exactly one row must be selected; otherwise the dialog stays open.
        If lvMatchObject.SelectedItems IsNot Nothing AndAlso lvMatchObject.SelectedItems.Count = 1 Then
            m_FoundHObj = m_alHObjs.Item(lvMatchObject.SelectedItems(0).Index)
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        Else
            MsgBox("You must select object or click 'Cancel' button")
        End If
    End Sub

    Private Sub lvMatchObject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMatchObject.SelectedIndexChanged
        If lvMatchObject.SelectedItems IsNot Nothing AndAlso lvMatchObject.SelectedItems.Count = 1 Then
            FillAtribsLV(m_alHObjs.Item(lvMatchObject.SelectedItems(0).Index))
            ' Resized here because each candidate can have a different row count, which changes
            ' the scroll-bar allowance.
            SetColumnWidthForAttributes(lvAttribs)
        Else
            lvAttribs.Items.Clear()
        End If
    End Sub

End Class
