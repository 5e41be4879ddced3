' Shows a node's spots before and after processing, side by side, so a user can check them. The
' left view draws spots parsed from the input XML, and the right view draws a working set built
' from the base class's copy of the main element. ShowXml must run before the other members do
' useful work: it binds the validate node, loads the original spots, enables the layer buttons and
' sets the ready flag that ShowSpots and the approve button depend on. Picking a tree object or a
' layer button runs ShowSpots, and scroll, view and zoom changes on either view are copied onto
' the other. LogChangedObjects compares the working spots with the node and writes one warning for
' each difference found.
Imports System.ComponentModel
Imports System.Xml
Imports Torvirio.Lanmelix.Base

Public Class ValidateUI
    Inherits CommonUI

    Private m_oValidateNodeUI As Lanmelix.UI4Validate
    Private m_oValidateNode As Lanmelix.ValidateNode
    ''' <summary>
    ''' Spots parsed from xmlInput in ShowXml and drawn in svInput; ShowSpots only reads them.
    ''' </summary>
    Private m_oOriginalSpots As Lanmelix.Spots
    ''' <summary>
    ''' Spots built from MainXmlElementCopy and drawn in svOutput; LogChangedSpots compares these
    ''' against the node.
    ''' </summary>
    Private m_oWorkSpots As Lanmelix.Spots
    ''' <summary>
    ''' Gates ShowSpots and, through SetControlState, whether the approve button may be enabled;
    ''' ShowXml and ResetFinished set it to True.
    ''' </summary>
    Private m_fReadyState As Boolean
    ''' <summary>
    ''' One zoom factor shared by both views, so that the zoom buttons scale them together.
    ''' </summary>
    Private m_dZoom As Double = 1.0
    ''' <summary>
    ''' 0 means all layers, and 1 to 3 pick a single layer, as decoded in ShowSpots and
    ''' SetLayerButtons.
    ''' </summary>
    Private m_iCurLayer As Integer
    ''' <summary>
    ''' Summed toolbar item width measured with labels shown; Resize hides the labels when the free
    ''' width falls below it.
    ''' </summary>
    Private m_itbWidth As Integer

    ''' <summary>
    ''' Label texts kept in fields so Resize can restore them after blanking the buttons.
    ''' </summary>
    Private m_SE_text As String = "SuperEdit"
    Private m_lAll_text As String = "All"
    Private m_lBRA_text As String = "BRA"
    Private m_lBTA_text As String = "BTA"
    Private m_lNTA_text As String = "NTA"
    Private m_zIn_text As String = "+"
    Private m_zExt_text As String = " 0"
    Private m_zOut_text As String = "-"

    Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Replacing this set changes what svOutput draws on the next ShowSpots and what
    ''' LogChangedSpots compares.
    ''' </summary>
    Public Property WorkSpots() As Lanmelix.Spots
        Get
            Return m_oWorkSpots
        End Get
        Set(ByVal Value As Lanmelix.Spots)
            m_oWorkSpots = Value
        End Set
    End Property

    Public Sub New(ByVal nodeUI As ProcessingNodeUI)
        Me.New()

        MyBase.Init(nodeUI)
        ' VB names are case-insensitive, so this stores the constructor parameter, narrowed by
        ' implicit conversion to the UI4Validate type.
        m_oValidateNodeUI = NodeUI

        tbButton_SE.Text = m_SE_text
        tbButton_LayersAll.Text = m_lAll_text
        tbButton_LayersBRA.Text = m_lBRA_text
        tbButton_LayersBTA.Text = m_lBTA_text
        tbButton_LayersNTA.Text = m_lNTA_text
        tbButton_ZoomIn.Text = m_zIn_text
        tbButton_ZoomExt.Text = m_zExt_text
        tbButton_ZoomOut.Text = m_zOut_text

        With Me
            ' Measured here, after the labels are set, so the total reflects the buttons at full
            ' text width.
            .m_itbWidth = tbButton_SE.Rectangle.Width + tbSeparator1.Rectangle.Width + tbButton_LayersAll.Rectangle.Width + _
            tbButton_LayersBRA.Rectangle.Width + tbButton_LayersBTA.Rectangle.Width + tbButton_LayersNTA.Rectangle.Width + _
            tbButton_ZoomIn.Rectangle.Width + tbButton_ZoomExt.Rectangle.Width + tbButton_ZoomOut.Rectangle.Width + _
            tbSeparator2.Rectangle.Width
        End With
    End Sub

    Public Overrides Sub SetControlState(ByVal controlsEnabled As Boolean, ByVal approveButtonEnabled As Boolean, ByVal processButtonEnabled As Boolean, ByVal resetButtonEnabled As Boolean)
        MyBase.SetControlState(controlsEnabled, approveButtonEnabled, processButtonEnabled, resetButtonEnabled)
        Dim ctrl As Control
        For Each ctrl In Controls
            ctrl.Enabled = controlsEnabled
        Next

        If controlsEnabled Then
            btApprove.Enabled = m_fReadyState
        End If
    End Sub

    Public Overrides Sub InitXml(ByVal xml As System.Xml.XmlElement)
        MyBase.InitXml(xml)
        ' The set is built around whatever m_oValidateNode holds at this point, and ShowXml is
        ' where that field is assigned.
        m_oWorkSpots = New Spots(m_oValidateNode)
        m_oWorkSpots.InitData(MainXmlElementCopy)
    End Sub

    Public Overrides Sub ShowXml(ByVal xmlInput As System.Xml.XmlElement, ByVal xmlOutput As System.Xml.XmlElement)
        Dim strTemp As String
        Dim xnlList As XmlNodeList
        Dim xnl As XmlElement

        XmlIdName = m_oValidateNodeUI.ProcNode.XmlIdName

        ' Lays out the panes before any spots are drawn; the handler ignores its arguments, so
        ' Nothing is passed.
        ucValidateUI_Resize(Nothing, Nothing)

        m_oValidateNode = m_oValidateNodeUI.ValidateNode
        ' Parsed from xmlInput, not from MainXmlElementCopy, so the left view keeps the unedited
        ' spots.
        m_oOriginalSpots = New Spots(m_oValidateNode)
        m_oOriginalSpots.InitData(xmlInput)

        MyBase.ShowXml(xmlInput, xmlOutput)

        m_fReadyState = True
        btApprove.Enabled = True

        ' Only layers named in the node config get their buttons enabled; names other than BRA,
        ' BTA and NTA are skipped.
        xnlList = m_oValidateNode.Config.SelectNodes("StdLayers/StdLayer")
        For Each xnl In xnlList
            strTemp = xnl.GetAttribute("Name")
            ' Устанавливаем доступность кнопок для каждого стандартного слоя
            Select Case strTemp
                Case "BRA"
                    tbButton_LayersBRA.Enabled = True
                Case "BTA"
                    tbButton_LayersBTA.Enabled = True
                Case "NTA"
                    tbButton_LayersNTA.Enabled = True
            End Select
        Next

        ' Start on "All".
        m_iCurLayer = 0
        SetLayerButtons()

        ' When input and output are the same element, there is nothing to compare, so approval is
        ' triggered through PerformClick without the user.
        If xmlInput Is xmlOutput Then
            btApprove.PerformClick()
        End If
    End Sub

    Public Sub ValidState(ByVal state As Boolean)
        ' One flag drives all four states, so validating either enables everything or disables
        ' everything.
        SetControlState(state, state, state, state)
    End Sub

    ''' <summary>
    ''' Needs ShowXml to have run first and a tree object to be selected; otherwise it returns
    ''' without touching either view.
    ''' </summary>
    Public Sub ShowSpots()
        'Функция подбирает и индексирует споты для отображения в зоне просмотра
        '
        ' Algorithm:
        ' - GetCurrentObject -> xmlID 
        ' - Get spotID form xmlID
        ' - Get spot from spotid
        '===============================================================================================================

        Dim xeSpotGroup As XmlElement
        Dim xeLinkSpot As XmlElement
        Dim xnlList As XmlNodeList
        Dim sSpotId As String
        Dim sSpotList As String
        '===============================================================================================================
        ' Если состояние не готово, то и рисовать нечего
        '===============================================================================================================
        If Not m_fReadyState Then Exit Sub

        Dim strCurXmlId As String = tvHier.CurrentObjectByXmlId
        If strCurXmlId Is Nothing Then Exit Sub

        ' Stays empty in "All" mode, where spots are collected into a list instead of matched by
        ' layer.
        Dim sBoldLayer As String = ""

        If m_iCurLayer > 0 Then
            ' m_iCurLayer 1, 2 and 3 stand for the BRA, BTA and NTA layers, whatever order the
            ' config lists its StdLayers in.
            sBoldLayer = CStr(Choose(m_iCurLayer, "BRA", "BTA", "NTA"))
        End If

        svInput.Spots = m_oOriginalSpots.Spots
        ' Each returned link element carries a SpotID, and only IDs that resolve to an svg group
        ' under PhysDoc/Spots are drawn.
        xnlList = m_oOriginalSpots.GetSpotsInLinksForXmlId(strCurXmlId)
        svInput.SpotId = Nothing
        sSpotList = ""

        For Each xeLinkSpot In xnlList
            xeSpotGroup = InputXml.SelectSingleNode( _
                            "/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc" & _
                            "/Spots/svg:svg/svg:g/svg:g" & _
                            "[@id='" & xeLinkSpot.GetAttribute("SpotID") & "']" _
                            , m_oOriginalSpots.NamespaceManager)

            If Not xeSpotGroup Is Nothing Then
                ' "Правильный" тип xmlID
                sSpotId = xeLinkSpot.GetAttribute("SpotID")

                ' In "All" mode IDs are joined with commas, so links to s1 and s2 give "s1,s2"; in
                ' layer mode the first group whose parent's title equals the layer name wins.
                If m_iCurLayer = 0 Then
                    If sSpotList.Length = 0 Then
                        sSpotList = sSpotId
                    Else
                        sSpotList &= "," & sSpotId
                    End If
                Else
                    ' Ищем spotid, соответствующий sBoldLayer
                    If xeSpotGroup.ParentNode.SelectSingleNode("@title").InnerText = sBoldLayer Then
                        svInput.SpotId = sSpotId
                        Exit For
                    End If
                End If
            End If

        Next

        ' When nothing was collected, SpotList keeps its earlier value; in layer mode only SpotId
        ' is set.
        If sSpotList.Length > 0 Then
            svInput.SpotList = sSpotList
        End If

        svOutput.Spots = m_oWorkSpots.Spots
        xnlList = m_oWorkSpots.GetSpotsInLinksForXmlId(strCurXmlId)
        svOutput.SpotId = Nothing
        sSpotList = ""

        For Each xeLinkSpot In xnlList
            ' Looks spots up in the working copy rather than InputXml, so edited or added spots
            ' resolve here.
            xeSpotGroup = MainXmlElementCopy.SelectSingleNode( _
                    "/LANMELIXNodeInput/TorvirioDataExchangeFormat/HDocDatabase/LogDocs/LogDoc/PhysDoc" & _
                    "/Spots/svg:svg/svg:g/svg:g" & _
                    "[@id='" & xeLinkSpot.GetAttribute("SpotID") & "']" _
                    , m_oValidateNode.Spots.NamespaceManager)

            If Not xeSpotGroup Is Nothing Then
                ' "Правильный" тип xmlID
                sSpotId = xeLinkSpot.GetAttribute("SpotID")

                If m_iCurLayer = 0 Then
                    If sSpotList.Length = 0 Then
                        sSpotList = sSpotId
                    Else
                        sSpotList &= "," & sSpotId
                    End If
                Else
                    ' Ищем spotid, соответствующий sBoldLayer
                    If xeSpotGroup.ParentNode.SelectSingleNode("@title").InnerText = sBoldLayer Then
                        svOutput.SpotId = sSpotId
                        Exit For
                    End If
                End If
            End If
        Next

        If sSpotList.Length > 0 Then
            svOutput.SpotList = sSpotList
        Else
            svOutput.Extents = svInput.Extents
        End If

    End Sub

    ''' <summary>
    ''' Logs the spot changes first, then rebuilds the tree from InputXml, saving and restoring the
    ''' selected object so the selection survives the rebuild.
    ''' </summary>
    Public Overrides Sub LogChangedObjects()
        LogChangedSpots()
        Dim strCurXmlId As String = tvHier.CurrentObjectByXmlId
        tvHier.ShowXml(m_oValidateNodeUI, InputXml)
        tvHier.CurrentObjectByXmlId = strCurXmlId
    End Sub

    Private Sub LogChangedSpots()
        'Выполняется сравнение Work And Copy Spots и возвращаются изменения.
        '
        ' Algorithm:
        ' - Вызвать метод сравнения
        ' - преобразовать результаты
        '===============================================================================================================
        Dim aRes As ArrayList = New ArrayList
        Dim vItem As Object
        Dim oProperty As IDictionary
        Dim vChangeItem As Object
        Dim vChangeType As Object
        Dim vChangeLayer As Object
        Dim sMessageId As String = ""
        Dim sMessage As String = ""

        ' Сравнение Spots
        m_oValidateNode.Compare(m_oWorkSpots, aRes)

        ' Если есть данные после сравнения, добавляем лог.
        For Each vItem In aRes
            oProperty = vItem
            ' Class and ErrId are pulled out and removed, so only the remaining entries, Layer
            ' among them, go to the logger as properties.
            vChangeItem = oProperty("Class")
            oProperty.Remove("Class")
            vChangeType = oProperty("ErrId")
            oProperty.Remove("ErrId")
            vChangeLayer = oProperty("Layer")
            ' An ErrId other than Chg, Del or Add leaves the message id and text from the previous
            ' item, or empty strings for the first item.
            Select Case vChangeType.ToString
                Case "Chg"
                    sMessageId = MessageId.ObjectSpotsChange.ToString
                    sMessage = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Spot geometry on layer {0} is changed", vChangeLayer.ToString)
                Case "Del"
                    sMessageId = MessageId.ObjectSpotsDelete.ToString
                    sMessage = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Spot is removed from layer {0}", vChangeLayer.ToString)
                Case "Add"
                    sMessageId = MessageId.ObjectSpotsAdd.ToString
                    sMessage = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Spot is added to layer {0}", vChangeLayer.ToString)
            End Select
            m_oValidateNodeUI.ProcNode.Logger.Write(m_oValidateNodeUI.ProcNode.NodeName, ILogWriter.MessageType.WarningMessage, sMessageId, sMessage, vChangeItem.ToString, oProperty)

        Next

    End Sub

    ''' <summary>
    ''' Enum names become message id strings through ToString when an entry is logged.
    ''' </summary>
    Private Enum MessageId
        ObjectSpotsChange
        ObjectSpotsDelete
        ObjectSpotsAdd
    End Enum

#Region "Form's event handlers"

    Private Sub ucValidateUI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iWidth, iHeight As Integer

        ' The free width is what lies right of the main splitter, minus a 4-pixel margin.
        iWidth = Me.Width - (MainSplitter.Left + MainSplitter.Width) - 4

        If iWidth < m_itbWidth Then
            tbButton_SE.Text = ""
            tbButton_LayersAll.Text = ""
            tbButton_LayersBRA.Text = ""
            tbButton_LayersBTA.Text = ""
            tbButton_LayersNTA.Text = ""
            tbButton_ZoomIn.Text = ""
            tbButton_ZoomExt.Text = ""
            tbButton_ZoomOut.Text = ""
        Else
            tbButton_SE.Text = m_SE_text
            tbButton_LayersAll.Text = m_lAll_text
            tbButton_LayersBRA.Text = m_lBRA_text
            tbButton_LayersBTA.Text = m_lBTA_text
            tbButton_LayersNTA.Text = m_lNTA_text
            tbButton_ZoomIn.Text = m_zIn_text
            tbButton_ZoomExt.Text = m_zExt_text
            tbButton_ZoomOut.Text = m_zOut_text
        End If

        ' The free width is split into two equal panes, each at least 64. E.g. iWidth 500 gives 250
        ' each, with the output pane at x = 254. The Integer assignment rounds half to even, so
        ' 301 gives 150 and 303 gives 152.
        If iWidth > 2 * 64 Then
            iWidth = iWidth / 2
        Else
            iWidth = 64
        End If

        ' The view height is what the common panel leaves after the label and the toolbar, never
        ' less than 64.
        iHeight = CommonPanel.Height - lbInput.Height - VToolBar.Height

        If iHeight < 64 Then
            iHeight = 64
        End If

        lbInput.SetBounds(0, lbInput.Top, iWidth, lbInput.Height)
        svInput.SetBounds(0, svInput.Top, iWidth, iHeight)

        ' Output label and view start 4 pixels past the input pane, mirroring the margin taken off
        ' above.
        lbOutput.SetBounds(iWidth + 4, lbOutput.Top, iWidth, lbOutput.Height)
        svOutput.SetBounds(iWidth + 4, svOutput.Top, iWidth, iHeight)
    End Sub

    Private Sub svInput_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles svInput.Scroll
        Dim sObjName As String

        ' The sender's type name tells a horizontal scroll from a vertical one; only that axis is
        ' copied to the other view.
        sObjName = sender.GetType.Name

        If sObjName = "HScrollBar" Then
            svOutput.HorizontalPosition = svInput.HorizontalPosition
        ElseIf sObjName = "VScrollBar" Then
            svOutput.VerticalPosition = svInput.VerticalPosition
        End If
    End Sub

    Private Sub svOutput_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles svOutput.Scroll
        Dim sObjName As String

        sObjName = sender.GetType.Name

        If sObjName = "HScrollBar" Then
            svInput.HorizontalPosition = svOutput.HorizontalPosition
        ElseIf sObjName = "VScrollBar" Then
            svInput.VerticalPosition = svOutput.VerticalPosition
        End If
    End Sub

    Private Sub svInput_Window(ByVal sender As Object, ByVal e As System.EventArgs) Handles svInput.Window
        ' Picks up the zoom from a view-window change so later zoom-button steps continue from it,
        ' and copies the view across.
        m_dZoom = svInput.Zoom
        svOutput.View = svInput.View
    End Sub

    Private Sub svOutput_Window(ByVal sender As Object, ByVal e As System.EventArgs) Handles svOutput.Window
        m_dZoom = svOutput.Zoom
        svInput.View = svOutput.View
    End Sub

    Private Sub btZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The limit is checked before multiplying, so the zoom can exceed 9 by up to 10%: from
        ' 1.0, twenty-three clicks reach about 8.95 and the next gives about 9.85.
        If m_dZoom < 9.0 Then
            m_dZoom *= 1.1
            svInput.Zoom = m_dZoom
            svOutput.Zoom = m_dZoom
        End If
    End Sub

    Private Sub btZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same check-then-step rule as zooming in, so the lower bound can drop up to 10% below
        ' 1/9.
        If m_dZoom > 1.0 / 9.0 Then
            m_dZoom /= 1.1
            svInput.Zoom = m_dZoom
            svOutput.Zoom = m_dZoom
        End If
    End Sub

    Private Sub btZoomExt_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Resets the shared factor along with both views, so the next zoom step starts from 1.0.
        m_dZoom = 1.0
        svInput.ResetView()
        svOutput.ResetView()
    End Sub

    Private Sub ucValidateUI_ObjectSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.ObjectSelected
        ' Spots are drawn before the reset, so the new object opens at its default view rather
        ' than the previous zoom.
        ShowSpots()
        m_dZoom = 1.0
        svInput.ResetView()
        svOutput.ResetView()
    End Sub

    Private Sub ucValidateUI_MainSplitterMoved(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MainSplitterMoved
        ' Moving the splitter changes the free width, so the panes are re-laid out exactly as on a
        ' resize.
        ucValidateUI_Resize(sender, e)
    End Sub

#End Region

#Region "ToolBar's Event Handlers"
    ''' <summary>
    ''' Clears the Pushed state of the other three layer buttons and leaves the chosen button's own
    ''' state as the toolbar set it.
    ''' </summary>
    Private Sub SetLayerButtons()
        Select Case m_iCurLayer
            Case 0
                tbButton_LayersBRA.Pushed = False
                tbButton_LayersBTA.Pushed = False
                tbButton_LayersNTA.Pushed = False
            Case 1
                tbButton_LayersAll.Pushed = False
                tbButton_LayersBTA.Pushed = False
                tbButton_LayersNTA.Pushed = False
            Case 2
                tbButton_LayersAll.Pushed = False
                tbButton_LayersBRA.Pushed = False
                tbButton_LayersNTA.Pushed = False
            Case 3
                tbButton_LayersAll.Pushed = False
                tbButton_LayersBRA.Pushed = False
                tbButton_LayersBTA.Pushed = False
        End Select
    End Sub

    Private Sub VToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles VToolBar.ButtonClick
        ' Buttons are identified by position in the toolbar: 0 is super-edit, 2 to 5 are All, BRA,
        ' BTA and NTA, and 7 to 9 are zoom in, reset and zoom out; 1 and 6 do nothing.
        Select Case sender.Buttons.IndexOf(e.Button)
            Case 0
                m_oValidateNodeUI.ProcessEdit()

                ' Здесь переключаем слои с последующей обработкой
            Case 2
                m_iCurLayer = 0
                SetLayerButtons()
                ShowSpots()
            Case 3
                m_iCurLayer = 1
                SetLayerButtons()
                ShowSpots()
            Case 4
                m_iCurLayer = 2
                SetLayerButtons()
                ShowSpots()
            Case 5
                m_iCurLayer = 3
                SetLayerButtons()
                ShowSpots()

                ' Кнопки масштабирования
            Case 7
                btZoomIn_Click(sender, e)
            Case 8
                btZoomExt_Click(sender, e)
            Case 9
                btZoomOut_Click(sender, e)
        End Select
    End Sub
#End Region

#Region "Node Event Handlers"
    Private Sub ucValidateUI_ResetFinished(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResetFinished
        ' Reloads the working spots from the main element copy and marks the UI ready again, so
        ' the output view shows data once more.
        m_oWorkSpots.InitData(MainXmlElementCopy)
        m_fReadyState = True
        btApprove.Enabled = True
        ShowSpots()
    End Sub
#End Region

End Class
