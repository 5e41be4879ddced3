' Drives a matching panel that compares imported objects and logical documents with their
' counterparts in the HyperDoc export, and lets the user match, re-key or ignore them. Selecting a
' tree object first saves pending edits in both attribute lists, then shows the object beside its
' export counterpart and can load same-class siblings into a combo box. Match and New both run
' through NewOrMatch, which rebuilds the object's id block, restores its children from the input
' XML, runs the matching node interactively and redraws the tree, document list and log. The
' working XML (MainXmlElementCopy) is deep-copied after processing, approval and reset so later
' edits never touch the shared original. The export XML is kept twice, live and pristine, so a
' reset can restore it.
Imports System.Xml
Imports Torvirio.Lanmelix.Base

Public Class MatchUI

    ''' <summary>
    ''' Live HyperDoc export element passed to ShowXml, used to find each object's counterpart by id
    ''' block; replaced from m_xeExportOrig on reset.
    ''' </summary>
    Private m_xeHDocExport As XmlElement
    ''' <summary>
    ''' Sibling XML last returned by ReadSiblings; kept so toggling chShowUnm can refill the combo
    ''' box without reading it again.
    ''' </summary>
    Private m_xeSibl As XmlElement
    ''' <summary>
    ''' Deep copy of the export taken in ShowXml, never edited, and the source that ResetFinished
    ''' restores m_xeHDocExport from.
    ''' </summary>
    Private m_xeExportOrig As XmlElement

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Match stays disabled until the user picks an item in cbSiblings, whose SelectedValueChanged
    ''' handler enables it.
    ''' </summary>
    Public Sub New(ByVal nodeUI As Base.ProcessingNodeUI)

        MyClass.New()

        ' Add any initialization after the InitializeComponent() call
        MyBase.Init(nodeUI)
        btMatch.Enabled = False
        objectAttributesList.Title = "Current object attributes"
        documentAttributesList.Title = "Current document attributes"
    End Sub

#Region " Overrides "

    Public Overrides Sub SetUIParameters(ByVal xmlParameters As System.Xml.XmlElement)
        MyBase.SetUIParameters(xmlParameters)
        ' Both lists get three columns (field name, imported value, HyperDoc value) and are tied
        ' to the element names they edit: ObjectAttr for objects, DocAttr for documents.
        objectAttributesList.Init(ObjColumnTitles, 1, Me.NodeUI, "ObjectAttr", True)
        documentAttributesList.Init(DocColumnTitles, 1, Me.NodeUI, "DocAttr", True)
    End Sub

    Public Overrides Sub SetControlState(ByVal controlsEnabled As Boolean, ByVal approveButtonEnabled As Boolean, ByVal processButtonEnabled As Boolean, ByVal resetButtonEnabled As Boolean)
        MyBase.SetControlState(controlsEnabled, approveButtonEnabled, processButtonEnabled, resetButtonEnabled)
        objectAttributesList.Enabled = controlsEnabled
        splitterObjects.Enabled = controlsEnabled
        documentAttributesList.Enabled = controlsEnabled
        splitterDocuments.Enabled = controlsEnabled
        documentButtonsPanel.Enabled = controlsEnabled
        ' The match-fields button and its panel stay enabled even when controlsEnabled is False,
        ' because EnableMatchFieldsButton only passes the flag to the siblings box and New.
        EnableMatchFieldsButton(controlsEnabled)
        ' Refreshes the document pane so the Import/Ignore radio buttons show the current LogDoc
        ' again after the state change.
        ShowDocumentAttributes()
    End Sub

    Private Sub EnableMatchFieldsButton(ByVal fEnabled As Boolean)
        pnObjBtns.Enabled = True
        gbSiblings.Enabled = fEnabled
        btNew.Enabled = fEnabled
        btMatchFields.Enabled = True
    End Sub

    'Can be called only after XML merge is done
    Public Overrides Sub ShowXml(ByVal xmlInput As System.Xml.XmlElement, ByVal xmlOutput As System.Xml.XmlElement)
        ' Keeps a reference to the input for counterpart lookups and a deep copy as the reset
        ' baseline before the base class displays anything.
        m_xeHDocExport = xmlInput
        m_xeExportOrig = Misc.CopyXml(xmlInput)
        MyBase.ShowXml(xmlInput, xmlOutput)
        ' Loading XML is not a user edit, so every dirty flag is cleared after the base display
        ' has run.
        Me.IsDirty = False
        objectAttributesList.IsDirty = False
        documentAttributesList.IsDirty = False
    End Sub

#End Region
    ''' <summary>
    ''' Returns NodeUI as a UI4Match, the type whose matching node and sibling and id-block lookups
    ''' this panel calls.
    ''' </summary>
    Private Function GetUI4Match() As UI4Match
        Return NodeUI
    End Function

    Private Shared Function ObjColumnTitles() As Collection
        ObjColumnTitles = New Collection()
        ObjColumnTitles.Add("Obj.field name", , , )
        ObjColumnTitles.Add("Imported value", , , )
        ObjColumnTitles.Add("HyperDoc value", , , )
    End Function

    Private Shared Function DocColumnTitles() As Collection
        DocColumnTitles = New Collection()
        DocColumnTitles.Add("Doc.field name", , , )
        DocColumnTitles.Add("Imported value", , , )
        DocColumnTitles.Add("HyperDoc value", , , )
    End Function

    ''' <summary>
    ''' Commits the object list's pending edit and, if anything changed, logs the edited object
    ''' under the value of its ObjectAttr named by XmlIdName, then clears the list's flag so the
    ''' same edit is not logged twice.
    ''' </summary>
    Private Sub SaveObjAttrChange()
        'SaveAttributeChange, IsDirty and EditedObject assume the changes
        'were made in relation to the ShowObjectAttributes in the AttributesControl
        objectAttributesList.SaveAttributeChange()
        If objectAttributesList.IsDirty Then
            Me.IsDirty = True

            'Save this hobject to changed hobject collection
            'Member "EditedHobject" of includes pointer to the element in main xml document,
            'it is not a disconnected copy!
            Me.AddChangedObject2Log( _
                objectAttributesList.EditedObjectDocument.SelectSingleNode("ObjectAttr[@Name='" & Me.XmlIdName & "']/@Value").InnerText _
             , objectAttributesList.EditedObjectDocument)
            objectAttributesList.IsDirty = False
        End If
    End Sub
    ''' <summary>
    ''' Commits the document list's edit, then logs it against the HObject linked to the selected
    ''' document: it finds that document's DBObject link, reads the first ObjectAttr name and value
    ''' there, and selects the HObject carrying that name and value.
    ''' </summary>
    Private Sub SaveDocAttrChange()
        'SaveAttributeChange, IsDirty and EditedObject assume the changes
        'were made in relation to the ShowObjectAttributes in the AttributesControl
        Dim sAttrName As String
        Dim sAttrValue As String
        Dim xeLinkedHObject As XmlElement
        Dim xeDBObject As XmlElement

        documentAttributesList.SaveAttributeChange()
        If documentAttributesList.IsDirty Then
            Me.IsDirty = True

            'Save this hobject to changed hobject collection
            'Member "EditedHobject" of includes pointer to the element in main xml document,
            'it is not a disconnected copy!
            xeDBObject = documentAttributesList.EditedObjectDocument.SelectSingleNode("//Links/ObjDocLinks/Link[LogDoc/@ID='" & Me.lvDocs.LogDocId & "']/DBObject")
            Dim xeObjectAttr As XmlElement = xeDBObject.SelectSingleNode("ObjectAttr")
            sAttrName = xeObjectAttr.GetAttribute("Name")
            sAttrValue = xeObjectAttr.GetAttribute("Value")
            ' Quote4XmlSelect is used for the value so it can sit inside the XPath literal; the
            ' name is inserted as it stands.
            xeLinkedHObject = documentAttributesList.EditedObjectDocument.SelectSingleNode( _
                "//HObject[ObjectAttr/@Name='" & sAttrName & "' and ObjectAttr/@Value=" & Misc.Quote4XmlSelect(sAttrValue) & "]" _
                )
            Me.AddChangedDocument2Log(Me.GetXmlIdValue(xeLinkedHObject), xeLinkedHObject)
            documentAttributesList.IsDirty = False
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected object next to its export counterpart, taking it from the working copy
    ''' first and from the processing node's input XML when the working copy does not hold it.
    ''' </summary>
    Private Sub ShowObjectAttributes()
        Dim sXmlId As String
        Dim xeMainCurrHo As XmlElement
        Dim xeHDoc As XmlElement

        sXmlId = Me.CurrentObjectByXmlId
        xeMainCurrHo = GetXmlElementByXmlId(MyBase.MainXmlElementCopy, sXmlId)
        If xeMainCurrHo Is Nothing Then
            xeMainCurrHo = GetXmlElementByXmlId(NodeUI.ProcNode.InputXml, sXmlId)
        End If

        ' GetHobjectByIdBlock is called even when no element was found; the counterpart is looked
        ' up in the live export, not the pristine copy.
        xeHDoc = GetUI4Match.GetHobjectByIdBlock(xeMainCurrHo, m_xeHDocExport)
        If (Not xeMainCurrHo Is Nothing) Then
            objectAttributesList.Title = NodeUI.ProcNode.OutputClassInfos()(xeMainCurrHo.GetAttribute("Class")).ClassDescription
        End If
        objectAttributesList.ShowObjectAttributes(xeMainCurrHo, xeHDoc)
        If Not xeMainCurrHo Is Nothing Then ColorOptionalAttribs(xeMainCurrHo.GetAttribute("Class"))
    End Sub

    ''' <summary>
    ''' Marks rows of optional attributes in blue using the matching node's converted-class info for
    ''' the given output class; a class with no converted info leaves every row unchanged.
    ''' </summary>
    Private Sub ColorOptionalAttribs(ByVal sClass As String)

        'Find which atributes are optional and should be colored blue
        Dim xiClassInfo As DBConvertedClassInfo = GetUI4Match.MatchingNode.DBConvertedInfo.GetDBConvertedClassByOutputName(sClass)
        If xiClassInfo Is Nothing Then
            Return
        End If

        Dim xiAttr As DBConvertedAttributesInfo
        Dim iAttr As Integer
        For iAttr = 0 To Me.objectAttributesList.lvAttrs.Items.Count - 1
            xiAttr = xiClassInfo.GetDBConvertedAttributeByOutputName(Me.objectAttributesList.lvAttrs.Items(iAttr).Text)
            ' The loop stops at the first row whose name has no converted attribute, so rows after
            ' it keep their default colour.
            If xiAttr Is Nothing Then
                Exit Sub
            End If
            If xiAttr.IsOptional Then
                Me.objectAttributesList.lvAttrs.Items(iAttr).ForeColor = Color.Blue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the first LogDoc of the working copy beside the LogDoc with the same ID in the
    ''' matching node's HDoc subtree, then sets the Import/Ignore radio buttons for one of three
    ''' cases.
    ''' </summary>
    Private Sub ShowDocumentAttributes()
        Dim sStatus As String
        Dim xeLogDoc As XmlElement = Nothing
        Dim xeHDoc As XmlElement

        If Not MyBase.MainXmlElementCopy Is Nothing Then
            xeLogDoc = MyBase.MainXmlElementCopy.SelectSingleNode("//LogDocs/LogDoc")
        End If
        If xeLogDoc Is Nothing Then
            xeHDoc = Nothing
        Else
            xeHDoc = _
                GetUI4Match.MatchingNode.HdocSubtree.SelectSingleNode( _
                "//LogDocs/LogDoc[@ID='" & xeLogDoc.GetAttribute("ID") & "']")
        End If

        documentAttributesList.ShowObjectAttributes(xeLogDoc, xeHDoc)
        ' Setting Checked raises the CheckedChanged handlers below whenever the state actually
        ' changes. Checking Import then rewrites any LogDoc status other than "add" or "upd" to
        ' "add" and marks the panel dirty. Checking Ignore sets "unc".
        If xeLogDoc Is Nothing Then
            rbDocIgnore.Checked = True
            rbDocImport.Checked = False
            rbDocIgnore.Enabled = False
            rbDocImport.Enabled = False
        ElseIf xeHDoc Is Nothing Then
            rbDocIgnore.Checked = False
            rbDocImport.Checked = True
            rbDocIgnore.Enabled = False
            rbDocImport.Enabled = False
        Else 'both logical and HDoc exist
            ' Status is read from the first LogDoc in the working copy, the same element the
            ' radio-button handlers later rewrite.
            sStatus = MyBase.MainXmlElementCopy.SelectSingleNode("//LogDocs/LogDoc/@Status").InnerText
            If (sStatus = "add" Or sStatus = "upd") Then
                rbDocIgnore.Checked = False
                rbDocImport.Checked = True
            Else
                rbDocIgnore.Checked = True
                rbDocImport.Checked = False
            End If
            rbDocIgnore.Enabled = True
            rbDocImport.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Fills cbSiblings with sibling HObjects of the current object's class and preselects the one
    ''' whose marshalled key equals the current object's key.
    ''' </summary>
    Private Sub LoadToCbSibl(ByVal xeSibl As XmlElement, ByVal xeCurr As XmlElement)
        ' When chShowUnm is checked, siblings whose key is among the current object's keys but is
        ' not its own key are left out; the current object and unrelated siblings are still
        ' listed.
        Dim bShowAll As Boolean = Not chShowUnm.Checked
        Dim fCurrent As Boolean
        Dim fCompatible As Boolean
        Dim xiClassInfos As ClassInfoCollection
        Dim xeCurrentSibl As HobjectForCombo = Nothing

        cbSiblings.Items.Clear()
        xiClassInfos = NodeUI.ProcNode.OutputClassInfos()
        lbObjCls.Text = xiClassInfos(xeCurr.GetAttribute("Class")).ClassDescription

        Dim newHobject As HobjectForCombo
        ' htOCurKey holds every key form of the current object, while sCurKey is its single
        ' marshalled key; for example, a sibling with another object's key that the current object
        ' also carries counts as compatible but not current.
        Dim htOCurKey As Hashtable = Misc.GetAllKeys(xeCurr, xiClassInfos)
        Dim sCurKey As String = Misc.MarshallKey(xeCurr, xiClassInfos)
        cbSiblings.DisplayMember = "HObjectDescr"
        cbSiblings.BeginUpdate()

        ' The leading // searches the whole owner document of xeSibl, not only the nodes below it.
        For Each xeHobj As XmlElement In xeSibl.SelectNodes("//HObject[@Class = '" & xeCurr.GetAttribute("Class") & "']")
            Dim sOKey As String
            sOKey = Misc.MarshallKey(xeHobj, xiClassInfos)
            'Assume that all source objects have the same format of key
            fCurrent = (sOKey = sCurKey)
            fCompatible = htOCurKey.Contains(sOKey)
            If Not bShowAll Then
                If fCurrent Then
                ElseIf fCompatible Then
                    Continue For
                End If
            End If
            newHobject = New HobjectForCombo(xeHobj, NodeUI.ProcNode.OutputClassInfos)
            If fCurrent Then
                xeCurrentSibl = newHobject
            End If
            cbSiblings.Items.Add(newHobject)
        Next
        cbSiblings.EndUpdate()
        If Not xeCurrentSibl Is Nothing Then
            cbSiblings.SelectedItem = xeCurrentSibl
        End If
        ' Setting SelectedItem above raises SelectedValueChanged, which enables Match, so Match is
        ' disabled again here and the user must pick an item before matching.
        btMatch.Enabled = False
    End Sub

    ''' <summary>
    ''' Gives xeHO a new id block and returns True when one was applied. Without manual entry, the
    ''' key comes from the template object and, with no template, nothing happens. With manual
    ''' entry, the user is asked for each id block field, with the field's current value as the
    ''' default.
    ''' </summary>
    Private Function PrepNewIdBlock(ByRef xeHO As XmlElement, ByVal fManually As Boolean, Optional ByVal xeTemplHO As XmlElement = Nothing) As Boolean
        'In case new object is added, new IdBlock should be formed,
        'if it is done manually, there should be samples for IdBlock parts
        'in matching object attributes
        Dim deIdBlockField As Collections.DictionaryEntry
        If Not fManually And xeTemplHO Is Nothing Then
            Return False
        End If
        Dim xiClassInfo As ClassInfo
        xiClassInfo = NodeUI.ProcNode.OutputClassInfos()(xeHO.GetAttribute("Class"))
        If xiClassInfo Is Nothing Then
            Return False
        End If
        If Not fManually Then
            Misc.ReplaceKeyInXml(xeHO, NodeUI.ProcNode.OutputClassInfos(), xeTemplHO)
        Else 'Manual input
            Dim coMarshallKey As New Collection
            Dim sMsg As String
            Dim sInput As String
            Dim xeAttr As XmlElement
            For Each deIdBlockField In xiClassInfo.IdBlockFields
                sMsg = String.Format(Globalization.CultureInfo.CurrentCulture, "Enter the proper key value for field {0}", deIdBlockField.Key)
                xeAttr = xeHO.SelectSingleNode("ObjectAttr[@Name = '" & deIdBlockField.Key & "']")
                sInput = InputBox(sMsg, MessageCaption, xeAttr.GetAttribute("Value"))
                ' InputBox returns an empty string on Cancel, so cancelling or clearing any prompt
                ' returns False before ReplaceKeyInXml, leaving xeHO's key unchanged.
                If sInput.Length = 0 Then
                    Return False
                Else
                    coMarshallKey.Add(sInput, deIdBlockField.Key)
                End If
            Next
            Misc.ReplaceKeyInXml(xeHO, NodeUI.ProcNode.OutputClassInfos(), coMarshallKey)
        End If
        Return True 'IdBlock prepared
    End Function

    Private Sub btMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMatch.Click
        NewOrMatch(True)
    End Sub

    ''' <summary>
    ''' Shared path for Match (bMatch True, uses the selected sibling) and New (bMatch False, asks
    ''' for a key by hand). The order matters: pending edits are saved before the XML is rebuilt,
    ''' and the id block is replaced before the matching node processes the object.
    ''' </summary>
    Private Sub NewOrMatch(ByVal bMatch As Boolean)
        Dim xeHDoc As XmlElement = Nothing
        Dim sSelXPath As String
        Dim xeMergeCurr As XmlElement
        Dim sMergeID As String
        Dim sMessage As String = ""
        Dim xiClassInfos As ClassInfoCollection
        Dim deIdBlockField As DictionaryEntry
        Dim hobjsel As HobjectForCombo
        If bMatch Then
            If cbSiblings.SelectedItem Is Nothing Then Exit Sub
        End If
        sMergeID = CurrentObjectByXmlId
        xeMergeCurr = GetXmlElementByXmlId(MainXmlElementCopy, sMergeID)
        If xeMergeCurr Is Nothing Then Exit Sub
        ' The comparison ignores case, so a status such as "DEL" is refused too.
        If String.Compare(xeMergeCurr.GetAttribute("Status"), "del", True, Globalization.CultureInfo.CurrentCulture) = 0 Then
            MessageBox.Show("You can't match deleted object!", MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        SaveObjAttrChange()
        SaveDocAttrChange()
        Dim xnAttr As XmlNode
        If bMatch Then
            hobjsel = CType(cbSiblings.SelectedItem, HobjectForCombo)
            xeHDoc = hobjsel.XmlHobject
            If xeHDoc.GetAttribute("Class") <> xeMergeCurr.GetAttribute("Class") Then
                MessageBox.Show("You can't match objects of different classes!", MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            xiClassInfos = NodeUI.ProcNode.OutputClassInfos()
            ' A sibling whose marshalled key already appears among the current object's keys has
            ' been matched before. The code builds an XPath on its id block values, for example
            ' //HObject[ObjectAttr[@Name='A' and @Value='1'] and ObjectAttr[@Name='B' and
            ' @Value='2']], and reports the working-copy object it belongs to.
            If Misc.GetAllKeys(xeMergeCurr, xiClassInfos).Contains(Misc.MarshallKey(xeHDoc, xiClassInfos)) Then
                sSelXPath = "//HObject["
                For Each deIdBlockField In xiClassInfos(xeHDoc.GetAttribute("Class")).IdBlockFields
                    If sSelXPath <> "//HObject[" Then sSelXPath &= " and "
                    ' deIdBlockField.Value is a path prefix below xeHDoc where that key field's ObjectAttr
                    ' sits.
                    Dim xeOAtrr As XmlElement = xeHDoc.SelectSingleNode(deIdBlockField.Value & "/ObjectAttr[@Name='" & deIdBlockField.Key & "']")
                    sSelXPath &= "ObjectAttr[@Name='" & deIdBlockField.Key & "' and @Value=" & Misc.Quote4XmlSelect(xeOAtrr.GetAttribute("Value")) & "]"
                Next
                sSelXPath &= "]"

                For Each xnAttr In MainXmlElementCopy.SelectSingleNode(sSelXPath).SelectNodes("ObjectAttr")
                    ' Only non-empty attribute values are listed in the message.
                    If xnAttr.Attributes("Value").Value <> "" Then
                        sMessage &= xnAttr.Attributes("Name").Value & ": " & xnAttr.Attributes("Value").Value & vbCrLf
                    End If
                Next
                MessageBox.Show("Object from HyperDoc has been already matched to object: " & vbCrLf & sMessage, MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            btMatch.Enabled = False
        End If
        ' For Match the sibling's key becomes the template; for New, where xeHDoc is Nothing,
        ' manual entry is requested. A False result, such as a cancelled prompt, abandons the
        ' whole operation.
        If Not PrepNewIdBlock(xeMergeCurr, Not bMatch, xeHDoc) Then Exit Sub
        AddRemoved(xeMergeCurr, GetXmlElementByXmlId(NodeUI.ProcNode.InputXml, sMergeID))
        RemoveDeleted(xeMergeCurr)
        Me.Cursor = New Windows.Forms.Cursor(Windows.Forms.Cursors.WaitCursor.Handle)
        NodeUI.ProcState = ProcessingNodeUI.StateId.Process
        ' The interactive flag is set only around Process and DoMatching and is reset right after
        ' them.
        GetUI4Match.MatchingNode.IsInteractive = True
        GetUI4Match.MatchingNode.Process()
        GetUI4Match.MatchingNode.DoMatching(xeMergeCurr, xeHDoc)
        GetUI4Match.MatchingNode.IsInteractive = False
        ' The processed result is deep-copied again so later edits do not change the element the
        ' matching node just wrote.
        MainXmlElementCopy = Base.Misc.CopyXml(MainXmlElementCopy)
        tvHier.SetIdCollectionFromLog(IdCollectionFromLog)
        tvHier.ShowXml(NodeUI, Misc.MergeTrees(MainXmlElementCopy, NodeUI.ProcNode.InputXml, Me.XmlIdName).DocumentElement)
        lvDocs.ShowXml(MainXmlElementCopy)
        ' Restores the selection after the tree has been rebuilt from the merged working copy and
        ' input.
        CurrentObjectByXmlId = sMergeID
        ReloadLog(NodeUI.ProcNode.Logger.CurrentSection)
        Me.IsDirty = True
        Me.Cursor = New Windows.Forms.Cursor(Windows.Forms.Cursors.Default.Handle)
        NodeUI.ProcState = ProcessingNodeUI.StateId.Ready
    End Sub

    ''' <summary>
    ''' Resets the child HObjects of xeCurr to the versions in the input XML: each input child
    ''' replaces any element with the same XmlId below xeCurr, and the recursion repeats this for
    ''' every level beneath. It throws if the object is not found in the input.
    ''' </summary>
    Private Sub AddRemoved(ByRef xeCurr As XmlElement, ByVal xeCurrInOri As XmlElement)
        Dim sXmlId As String
        Dim xeMCF As XmlElement
        Dim xeORC As XmlElement

        If xeCurrInOri Is Nothing Then
            Throw New LanmelixException("Internal error: no such XMLID.")
        End If

        For Each xeORC In xeCurrInOri.SelectNodes("HObject")
            sXmlId = GetXmlIdValue(xeORC)
            xeMCF = GetXmlElementByXmlId(xeCurr, sXmlId, False)
            If Not xeMCF Is Nothing Then
                Misc.RemoveHobject(xeMCF, NodeUI.ProcNode.OutputClassInfos)
            End If
            xeMCF = Misc.AddHobject(xeCurr, xeORC, NodeUI.ProcNode.OutputClassInfos)
            AddRemoved(xeMCF, xeORC)
        Next
    End Sub

    ''' <summary>
    ''' Drops every descendant HObject marked Status='del' from the object before it is matched.
    ''' </summary>
    Private Shared Sub RemoveDeleted(ByVal xmlCurrentHobject As XmlElement)
        Dim xeDel As XmlElement
        ' A copy of the list: removing nodes while the XPath list is read can end it early.
        For Each xeDel In xmlCurrentHobject.SelectNodes(".//HObject[@Status='del']").Cast(Of XmlElement).ToList()
            xeDel.ParentNode.RemoveChild(xeDel)
        Next
    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        NewOrMatch(False)
    End Sub

    Private Sub btSiblings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiblings.Click
        GetSiblingsAndLoadToComboBox()
    End Sub

    ''' <summary>
    ''' Reads the current object's siblings from the database via ReadSiblings, keeps them in
    ''' m_xeSibl and loads the combo box; a Nothing result means there are no siblings.
    ''' </summary>
    Private Sub GetSiblingsAndLoadToComboBox()
        Dim sXmlId As String
        Dim xeCurr As XmlElement
        sXmlId = MyBase.CurrentObjectByXmlId
        xeCurr = GetXmlElementByXmlId(MainXmlElementCopy, sXmlId)
        If xeCurr Is Nothing Then Exit Sub
        Me.Cursor = New Windows.Forms.Cursor(Windows.Forms.Cursors.WaitCursor.Handle)
        m_xeSibl = GetUI4Match.ReadSiblings(xeCurr, MainXmlElementCopy)
        If m_xeSibl Is Nothing Then
            ' The cursor is restored before the message box so the wait cursor does not stay up
            ' while the dialog is open.
            Me.Cursor = New Windows.Forms.Cursor(Windows.Forms.Cursors.Default.Handle)
            MessageBox.Show("This object has no siblings in database.", MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        LoadToCbSibl(m_xeSibl, xeCurr)
        Me.Cursor = New Windows.Forms.Cursor(Windows.Forms.Cursors.Default.Handle)
    End Sub

    Private Sub cbSiblings_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSiblings.SelectedValueChanged
        btMatch.Enabled = True
    End Sub

    ''' <summary>
    ''' Refills the combo box from the cached siblings with the new filter; nothing happens before
    ''' siblings have been read.
    ''' </summary>
    Private Sub chShowUnm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chShowUnm.CheckedChanged
        Dim sXmlId As String
        Dim xeCurr As XmlElement
        sXmlId = MyBase.CurrentObjectByXmlId
        xeCurr = GetXmlElementByXmlId(MainXmlElementCopy, sXmlId)
        If xeCurr Is Nothing Or m_xeSibl Is Nothing Then Return
        LoadToCbSibl(m_xeSibl, xeCurr)
    End Sub

    ''' <summary>
    ''' Commits edits still pending in both attribute lists so approval includes them.
    ''' </summary>
    Private Sub ucMatchUI_ApproveClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ApproveClicked
        SaveObjAttrChange()
        SaveDocAttrChange()

    End Sub

    Private Sub ucMatchUI_ChangesApproved(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ChangesApproved
        'Must change MainXmlElementCopy, otherwise original MainXmlElement will be modified
        'It is imperative that you do a deep copy of the element
        MainXmlElementCopy = Base.Misc.CopyXml(MainXmlElementCopy)
    End Sub

    Private Sub ucMatchUI_ChangesNotApproved(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ChangesNotApproved
        ' Redisplaying both lists drops edits that were shown but not approved.
        ShowObjectAttributes()
        ShowDocumentAttributes()
    End Sub

    ''' <summary>
    ''' Keeps the attribute lists 355 pixels narrower than pnObj, so a 500-pixel panel gives
    ''' 145-pixel lists. If the common panel is too short for two 150-pixel panes plus the splitter,
    ''' the height is split evenly; for example, 280 with a 4-pixel splitter gives pnObj 138.
    ''' Otherwise neither pane is allowed below 150 pixels.
    ''' </summary>
    Private Sub ucMatchUI_CommonPanelResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CommonPanelResize
        If pnObj.Width > 360 Then
            objectAttributesList.Width = pnObj.Width - 355
            documentAttributesList.Width = objectAttributesList.Width
        End If
        If CommonPanel.Height < 300 + spHor.Height Then
            pnObj.Height = (CommonPanel.Height - spHor.Height) / 2
        ElseIf pnObj.Height < 150 Then
            pnObj.Height = 150
        ElseIf pnDoc.Height < 150 Then
            pnObj.Height = CommonPanel.Height - spHor.Height - 150
        End If
    End Sub

    ''' <summary>
    ''' Pending edits are saved first because SaveAttributeChange works on the object shown so far;
    ''' they must be committed before the next object is shown.
    ''' </summary>
    Private Sub ucMatchUI_ObjectSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.ObjectSelected
        SaveObjAttrChange()
        SaveDocAttrChange()
        ShowObjectAttributes()
        If chGetSiblingsOnObjectSelected.Checked Then
            GetSiblingsAndLoadToComboBox()
        End If
    End Sub

    Private Sub ucMatchUI_DocSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DocSelected
        ShowDocumentAttributes()
    End Sub

    Private Sub ucMatchUI_ProcessFinished(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ProcessFinished
        'Show current object and document attributes
        ShowObjectAttributes()
        ShowDocumentAttributes()
    End Sub

    ''' <summary>
    ''' Returns the panel to its reset state: a fresh deep copy of the working XML, the export
    ''' restored from the pristine copy, and the tree, document list and log rebuilt with the
    ''' previously selected object reselected.
    ''' </summary>
    Private Sub ucMatchUI_ResetFinished(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResetFinished
        Dim sCurr As String
        sCurr = CurrentObjectByXmlId
        'Must change MainXmlElementCopy, otherwise original MainXmlElement will be modified
        'It is imperative that you do a deep copy of the element
        MainXmlElementCopy = Base.Misc.CopyXml(MainXmlElementCopy)
        m_xeHDocExport = Base.Misc.CopyXml(m_xeExportOrig)
        tvHier.SetIdCollectionFromLog(IdCollectionFromLog)
        tvHier.ShowXml(NodeUI, Misc.MergeTrees(MainXmlElementCopy, NodeUI.ProcNode.InputXml, Me.XmlIdName).DocumentElement)
        lvDocs.ShowXml(MainXmlElementCopy)
        CurrentObjectByXmlId = sCurr
        ReloadLog(NodeUI.ProcNode.Logger.CurrentSection)
    End Sub

    Private Sub rbDocImport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDocImport.CheckedChanged
        If rbDocImport.Checked Then
            'Change status of LogDoc to "add" if it is not "add"
            Dim xeLogDoc As XmlElement
            If Not MainXmlElementCopy Is Nothing Then
                xeLogDoc = MainXmlElementCopy.SelectSingleNode("//LogDocs/LogDoc")
                ' Both "add" and "upd" already count as imported, so only other statuses are
                ' rewritten, and only then is the panel marked dirty.
                If Not xeLogDoc Is Nothing AndAlso xeLogDoc.GetAttribute("Status") <> "add" AndAlso xeLogDoc.GetAttribute("Status") <> "upd" Then
                    ApplyStatusToLogDoc(xeLogDoc, "add")
                    Me.IsDirty = True
                End If
            End If
        End If
    End Sub

    Private Sub rbDocIgnore_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDocIgnore.CheckedChanged
        If rbDocIgnore.Checked Then
            'Change status of LogDoc to "unc" if it is not "unc"
            Dim xeLogDoc As XmlElement
            If Not MainXmlElementCopy Is Nothing Then
                xeLogDoc = MainXmlElementCopy.SelectSingleNode("//LogDocs/LogDoc")
                If Not xeLogDoc Is Nothing AndAlso xeLogDoc.GetAttribute("Status") <> "unc" Then
                    ApplyStatusToLogDoc(xeLogDoc, "unc")
                    Me.IsDirty = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the status to the LogDoc, its PhysDoc and its Spots element, and as lowercase
    ''' "status" to every element below Spots, an attribute separate from "Status". A LogDoc without
    ''' PhysDoc is left untouched, including its own status.
    ''' </summary>
    Private Shared Sub ApplyStatusToLogDoc(ByVal xmlLogDoc As XmlElement, ByVal status As String)
        Dim xePD As XmlElement = xmlLogDoc.SelectSingleNode("PhysDoc")
        If xePD Is Nothing Then Return
        Dim xeSpots As XmlElement = xePD.SelectSingleNode("Spots")
        xmlLogDoc.SetAttribute("Status", status)
        xePD.SetAttribute("Status", status)
        xeSpots.SetAttribute("Status", status)

        Dim xnlSpots As XmlNodeList = xeSpots.SelectNodes(".//*")
        Dim xeSpot As XmlElement
        For Each xeSpot In xnlSpots
            xeSpot.SetAttribute("status", status)
        Next
    End Sub

    ''' <summary>
    ''' Opens the match-fields dialog for every converted class with non-empty input and output
    ''' names whose input name is not ROOT, ignoring case. For each class it offers the output
    ''' attributes other than the XmlId name, the id block key and the global id field.
    ''' </summary>
    Private Sub btMatchFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMatchFields.Click
        Dim dlgMatchFields As New MatchFields
        Dim ClassesToMatchList As New ArrayList
        Dim ColumnsToDisplay As New ArrayList
        Dim hashAttrList As New Hashtable
        Dim sAttr As String
        Dim sClass As String
        Dim sIdBlock As String = ""
        With GetUI4Match().MatchingNode
            'List of classes which are presented to user
            Dim xiDBClass As DBConvertedClassInfo
            For Each xiDBClass In .DBConvertedInfo.DBClassInfo
                If Not xiDBClass.InputClassName = "" And Not xiDBClass.OutputClassName = "" Then
                    If UCase(xiDBClass.InputClassName) <> "ROOT" Then
                        ClassesToMatchList.Add(xiDBClass.OutputClassName)
                    End If
                End If
            Next

            'List of attributes for each class which are be presented to user 
            'Done so that only permanent attributes are displayed in DataGrid - so user can choose between numbers/text and not numbers
            For Each sClass In ClassesToMatchList
                Dim deIdBlockField As DictionaryEntry
                For Each deIdBlockField In .OutputClassInfos(sClass).IdBlockFields
                    ' sIdBlock keeps only the last id block field's key, so only that key is
                    ' excluded from the columns below.
                    sIdBlock = CType(deIdBlockField.Key, String)
                Next
                ColumnsToDisplay = New ArrayList
                For Each sAttr In .DBConvertedInfo.GetDBConvertedClassByOutputName(sClass).OutputAttributesNames
                    If sAttr <> Me.XmlIdName And sAttr <> sIdBlock And sAttr <> .InputClassInfos(sClass).GlobalIdFieldName Then
                        ColumnsToDisplay.Add(sAttr)
                    End If
                Next
                hashAttrList.Add(sClass, ColumnsToDisplay)
            Next
            dlgMatchFields.Init(.MatchFields, ClassesToMatchList, hashAttrList, .UseIdBlock)
            If dlgMatchFields.ShowDialog() = DialogResult.OK Then
                ' While the id block is in use, the chosen fields are applied only if the user
                ' unchecked it in the dialog, which also switches the id block off; this dialog
                ' never switches it back on.
                If .UseIdBlock Then
                    If dlgMatchFields.chkUseIDBlock.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        .SetMatchFields(dlgMatchFields.Fields)
                        .UseIdBlock = False
                    End If
                Else
                    .SetMatchFields(dlgMatchFields.Fields)
                End If
            End If
        End With
    End Sub

    Private Sub chGetSiblingsOnObjectSelected_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chGetSiblingsOnObjectSelected.CheckedChanged
        ' With automatic sibling loading on, the manual Siblings button is disabled; turning it on
        ' loads siblings for the current object at once.
        btSiblings.Enabled = Not chGetSiblingsOnObjectSelected.Checked
        If chGetSiblingsOnObjectSelected.Checked Then
            GetSiblingsAndLoadToComboBox()
        End If
    End Sub
End Class
