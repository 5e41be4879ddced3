' Provides a generic editing panel with two attribute lists: one for the object selected in the
' tree and one for the document selected in the documents list. The panel reacts to events raised
' by CommonUI. When the selection changes or Approve is clicked, pending edits in both lists are
' committed and logged through AddChangedObject2Log and AddChangedDocument2Log. After processing
' or a rejected approval, both lists are refilled. The ColumnNumber UI parameter decides whether
' one tree (input or output, chosen by ShownXml) or both trees are shown side by side.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports Torvirio.Lanmelix.Base
Imports System.Windows.Forms

Public Class GenericUI
    Inherits CommonUI

    Public Sub New()
        MyBase.New()

        'Этот вызов необходим для _дизайнера_.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Titles are set after Init, and SetUIParameters later re-initialises the lists with column
    ''' headers, so this constructor only fixes the list captions.
    ''' </summary>
    Public Sub New(ByVal nodeUI As ProcessingNodeUI)
        Me.New()
        Init(nodeUI)

        ObjectAttributesList.Title = "Current object attributes"
        DocumentAttributesList.Title = "Current document attributes"

    End Sub

    Public Overrides Sub SetUIParameters(ByVal xmlParameters As System.Xml.XmlElement)
        MyBase.SetUIParameters(xmlParameters)

        ' ColumnNumber is read from the ExtraUIParams section and must parse as an integer. Each
        ' list gets the matching header set and the column count minus one, so 3 columns pass 2.
        Dim iColNum As Integer = CInt(UIParametersXml.SelectSingleNode("ExtraUIParams/Param[@Name='ColumnNumber']/@Value").InnerText)

        ObjectAttributesList.Init(ColumnTitles(iColNum), iColNum - 1, NodeUI, "ObjectAttr")
        DocumentAttributesList.Init(ColumnTitles(iColNum), iColNum - 1, NodeUI, "DocAttr")

    End Sub

    ''' <summary>
    ''' Extends the base enabling rules so both attribute lists follow the general controls flag
    ''' rather than any button flag.
    ''' </summary>
    Public Overrides Sub SetControlState(ByVal controlsEnabled As Boolean, ByVal approveButtonEnabled As Boolean, _
                                         ByVal processButtonEnabled As Boolean, ByVal resetButtonEnabled As Boolean)
        MyBase.SetControlState(controlsEnabled, approveButtonEnabled, processButtonEnabled, resetButtonEnabled)

        ObjectAttributesList.Enabled = controlsEnabled
        DocumentAttributesList.Enabled = controlsEnabled

    End Sub

    ''' <summary>
    ''' Commits the edit in the object list and logs it once, keyed by the object's XmlId attribute
    ''' value. Clearing the list's dirty flag afterwards stops a later save from logging the same
    ''' edit again.
    ''' </summary>
    Protected Overridable Sub SaveObjectAttributeChange()

        ObjectAttributesList.SaveAttributeChange()
        If ObjectAttributesList.IsDirty Then
            IsDirty = True
            AddChangedObject2Log(ObjectAttributesList.EditedObjectDocument.SelectSingleNode("ObjectAttr[@Name='" + XmlIdName + "']/@Value").InnerText, _
                                 ObjectAttributesList.EditedObjectDocument)
            ObjectAttributesList.IsDirty = False
        End If

    End Sub

    ''' <summary>
    ''' Commits the edit in the document list. It logs the changed data under the HObject that owns
    ''' the selected document, which it finds through the DBObject linked to that document.
    ''' </summary>
    Private Sub SaveDocAttrChange()
        Dim sAttrName As String
        Dim sAttrValue As String
        Dim xeLinkedHObject As XmlElement

        DocumentAttributesList.SaveAttributeChange()
        If DocumentAttributesList.IsDirty Then
            IsDirty = True

            'В колонке не может быть больше одного Doc-а
            Dim xeDBObjectLinked2Doc As XmlElement = CType(DocumentAttributesList.EditedObjectDocument.SelectSingleNode("//Links/ObjDocLinks/Link[LogDoc/@ID='" _
                                                                                                & lvDocs.LogDocId & "']/DBObject"), XmlElement)
            If xeDBObjectLinked2Doc Is Nothing Then Return

            Dim xeDBObjectAttr As XmlElement = CType(xeDBObjectLinked2Doc.SelectSingleNode("ObjectAttr"), XmlElement)
            sAttrName = xeDBObjectAttr.GetAttribute("Name")
            sAttrValue = xeDBObjectAttr.GetAttribute("Value")
            ' Finds the object whose attribute name and value match the DBObject linked to the
            ' document. Only the value is passed through Misc.Quote4XmlSelect.
            xeLinkedHObject = CType(DocumentAttributesList.EditedObjectDocument.SelectSingleNode("//HObject[ObjectAttr/@Name='" _
                                                        & sAttrName & "' and ObjectAttr/@Value=" & Misc.Quote4XmlSelect(sAttrValue) + "]"), XmlElement)
            AddChangedDocument2Log(GetXmlIdValue(xeLinkedHObject), _
                                   xeLinkedHObject)
            DocumentAttributesList.IsDirty = False
        End If

    End Sub

    ''' <summary>
    ''' Picks the source elements for the object list. With two columns only one tree is visible, so
    ''' one element is passed and the second is Nothing. With more columns, the input element and
    ''' the output copy are passed as a pair for comparison.
    ''' </summary>
    Protected Overridable Sub ShowObjectAttributes()
        Dim sObjXmlId As String = CurrentObjectByXmlId
        If sObjXmlId Is Nothing Then Return

        Dim xeObjectXml As XmlElement = Nothing
        Dim xeObjectCopyXml As XmlElement

        'Если в списке только 2 колонки значит только одна ветвь показываеца. Можно выбирать просто в ней
        If ObjectAttributesList.lvAttrs.Columns.Count = 2 Then
            Select Case ShownXml
                Case "Inp"
                    xeObjectXml = GetXmlElementByXmlId(InputXml, sObjXmlId)
                Case "Out"
                    xeObjectXml = GetXmlElementByXmlId(MainXmlElementCopy, sObjXmlId)
                Case "Both"
                    xeObjectXml = GetXmlElementByXmlId(MergedTreeXml, sObjXmlId)
            End Select
            xeObjectCopyXml = Nothing
        Else
            xeObjectXml = GetXmlElementByXmlId(InputXml, sObjXmlId)
            xeObjectCopyXml = GetXmlElementByXmlId(MainXmlElementCopy, sObjXmlId)
        End If

        SetObjAttribsTitle(sObjXmlId)
        ObjectAttributesList.ShowObjectAttributes(xeObjectXml, xeObjectCopyXml)

    End Sub

    ''' <summary>
    ''' Builds the object list caption from the class description found in the input or output class
    ''' infos. For the merged "Both" view, MainTree="1" marks an output-tree element. When no
    ''' ClassInfo is found, the raw Class attribute is used instead. If the element itself is
    ''' missing, the caption is left unchanged.
    ''' </summary>
    Private Sub SetObjAttribsTitle(ByVal sXmlId As String)
        Dim ciClassInfo As ClassInfo
        Dim xeObjectXml As XmlElement = Nothing

        ciClassInfo = Nothing
        Select Case ShownXml
            Case "Inp"
                xeObjectXml = GetXmlElementByXmlId(InputXml, sXmlId)
                If Not xeObjectXml Is Nothing Then _
                    ciClassInfo = NodeUI.ProcNode.InputClassInfos()(xeObjectXml.GetAttribute("Class"))
            Case "Out"
                xeObjectXml = GetXmlElementByXmlId(MainXmlElementCopy, sXmlId)
                If Not xeObjectXml Is Nothing Then _
                    ciClassInfo = NodeUI.ProcNode.OutputClassInfos()(xeObjectXml.GetAttribute("Class"))
            Case "Both"
                xeObjectXml = GetXmlElementByXmlId(MergedTreeXml, sXmlId)
                If Not xeObjectXml Is Nothing Then
                    If xeObjectXml.GetAttribute("MainTree") = "1" Then
                        ciClassInfo = NodeUI.ProcNode.OutputClassInfos()(xeObjectXml.GetAttribute("Class"))
                    Else
                        ciClassInfo = NodeUI.ProcNode.InputClassInfos()(xeObjectXml.GetAttribute("Class"))
                    End If
                End If
        End Select

        If xeObjectXml Is Nothing Then Return
        If ciClassInfo Is Nothing Then
            ObjectAttributesList.Title = xeObjectXml.GetAttribute("Class") & " attributes"
        Else
            ObjectAttributesList.Title = ciClassInfo.ClassDescription & " attributes"
        End If

    End Sub

    Protected Overridable Sub ShowDocumentAttributes()
        Dim oMainObjectDocs As XmlElement = Nothing
        Dim oInputObjectDocs As XmlElement = Nothing
        ' Only the LogDoc selected in the documents list is shown.
        Dim sLogDocPath As String = "//LogDocs/LogDoc[@ID='" & lvDocs.LogDocId & "']"

        'Если в списке только 2 колонки значит только одна ветвь показываеца. Можно выбирать просто в ней
        If DocumentAttributesList.lvAttrs.Columns.Count = 2 Then
            If ShownXml = "Inp" Then
                If Not InputXml Is Nothing Then oInputObjectDocs = CType(InputXml.SelectSingleNode(sLogDocPath), XmlElement)
            ElseIf Not MainXmlElementCopy Is Nothing Then
                oInputObjectDocs = CType(MainXmlElementCopy.SelectSingleNode(sLogDocPath), XmlElement)
            End If
            oMainObjectDocs = Nothing
        Else
            ' With more columns, the input document is passed first and the output document
            ' second, mirroring ShowObjectAttributes.
            If Not InputXml Is Nothing Then oInputObjectDocs = CType(InputXml.SelectSingleNode(sLogDocPath), XmlElement)
            If Not MainXmlElementCopy Is Nothing Then oMainObjectDocs = CType(MainXmlElementCopy.SelectSingleNode(sLogDocPath), XmlElement)
        End If

        DocumentAttributesList.ShowObjectAttributes(oInputObjectDocs, oMainObjectDocs)

    End Sub

    ''' <summary>
    ''' Maps the column count to header texts. For example, 3 gives input name, input value and
    ''' output value, with the output name column left out. Two columns with ShownXml "Both", or any
    ''' other count, yields an empty collection.
    ''' </summary>
    Private Function ColumnTitles(ByVal iColNumber As Integer) As Collection

        ColumnTitles = New Collection

        If iColNumber = 2 And ShownXml = "Out" Then
            ColumnTitles.Add(COL_HDR_OFN)
            ColumnTitles.Add(COL_HDR_OFV)
        ElseIf iColNumber = 2 And ShownXml = "Inp" Then
            ColumnTitles.Add(COL_HDR_IFN)
            ColumnTitles.Add(COL_HDR_IFV)
        ElseIf iColNumber = 3 Then
            ColumnTitles.Add(COL_HDR_IFN)
            ColumnTitles.Add(COL_HDR_IFV)
            ColumnTitles.Add(COL_HDR_OFV)
        ElseIf iColNumber = 4 Then
            ColumnTitles.Add(COL_HDR_IFN)
            ColumnTitles.Add(COL_HDR_IFV)
            ColumnTitles.Add(COL_HDR_OFN)
            ColumnTitles.Add(COL_HDR_OFV)
        End If
        Return ColumnTitles

    End Function

    Private Const COL_HDR_IFN As String = "Input field name"
    Private Const COL_HDR_IFV As String = "Input field value"
    Private Const COL_HDR_OFN As String = "Output field name"
    Private Const COL_HDR_OFV As String = "Output field value"

    ''' <summary>
    ''' Discards the uncommitted list edits and then redraws both lists from the XML.
    ''' </summary>
    Private Sub ucGenericUI_ChangesNotApproved(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ChangesNotApproved
        ObjectAttributesList.CancelChanges()
        DocumentAttributesList.CancelChanges()
        ShowObjectAttributes()
        ShowDocumentAttributes()
    End Sub

    ''' <summary>
    ''' Saving runs before the object list is refilled, so edits still held by the list are taken
    ''' from the previously selected object. The document list is only saved here; it is refilled by
    ''' DocSelected.
    ''' </summary>
    Private Sub ucGenericUI_ObjectSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.ObjectSelected
        SaveObjectAttributeChange()
        SaveDocAttrChange()
        ShowObjectAttributes()
    End Sub

    Private Sub ucGenericUI_DocSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DocSelected
        ShowDocumentAttributes()
    End Sub

    ''' <summary>
    ''' Approve commits both lists but does not redraw them.
    ''' </summary>
    Private Sub ucGenericUI_ApproveClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ApproveClicked
        SaveObjectAttributeChange()
        SaveDocAttrChange()
    End Sub

    ''' <summary>
    ''' Processing may change the output tree, so both lists are refreshed from the current XML.
    ''' </summary>
    Private Sub ucGenericUI_ProcessFinished(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ProcessFinished
        ShowObjectAttributes()
        ShowDocumentAttributes()
    End Sub

    Private Sub ucGenericUI_CommonPanelResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CommonPanelResize
        'Проверка на то, что высоты панел нормальные 
        If CommonPanel.Height < 300 + HorizontalSplitter.Height Then
            ObjectAttributesList.Height = CInt((CommonPanel.Height - HorizontalSplitter.Height) / 2)
        Else
            ' On a tall panel, each list keeps at least 150. For example, with a panel of 500, a
            ' splitter of 10 and a document list of 100, the object list becomes 500-10-150 = 340.
            If ObjectAttributesList.Height < 150 Then
                ObjectAttributesList.Height = 150
            ElseIf DocumentAttributesList.Height < 150 Then
                ObjectAttributesList.Height = CommonPanel.Height - HorizontalSplitter.Height - 150
            End If
        End If

    End Sub

End Class
