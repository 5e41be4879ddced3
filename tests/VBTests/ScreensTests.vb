Imports System.Reflection
Imports System.Windows.Forms
Imports Torvirio.Lanmelix
Imports Torvirio.Lanmelix.Base

''' <summary>
''' The interactive run (Main.Run without /batch) and its node screens, driven as a user drives them,
''' on copies of examples/interactive, drawings and hdoc: the floor through MiscNode (Drawings,
''' UI4Generic), ValidateNode (Validation, UI4Validate) and MatchingNode (Matching, UI4Match). The
''' dialogs the screens open are answered in the order they open.
''' </summary>
Public Class ScreensTests

    Private Shared ReadOnly m_Answers As New Queue(Of Action(Of Form))
    Private Shared ReadOnly m_Answered As New List(Of Form)
    Private Shared m_Unanswered As String

    ' A fresh folder holding interactive/, drawings/ and hdoc/ as examples/ has them, changed by the
    ' edits (file under the folder, text, its replacement, ...).
    Private Shared Function CopyExamples(ByVal ParamArray edits() As String) As String
        Dim dir As String = StatGenTests.NewDir()
        Dim examples As String = Path.Combine(Path.GetDirectoryName(GetType(ScreensTests).Assembly.Location), "..", "examples")
        For Each part As String In New String() {"interactive", "drawings", "hdoc"}
            For Each file As String In Directory.GetFiles(Path.Combine(examples, part), "*", SearchOption.AllDirectories)
                Dim copy As String = Path.Combine(dir, part, file.Substring(Path.Combine(examples, part).Length + 1))
                Directory.CreateDirectory(Path.GetDirectoryName(copy))
                IO.File.Copy(file, copy)
            Next
        Next
        For i As Integer = 0 To edits.Length - 1 Step 3
            Dim text As String = File.ReadAllText(Path.Combine(dir, edits(i)))
            Assert.Contains(edits(i + 1), text)
            File.WriteAllText(Path.Combine(dir, edits(i)), text.Replace(edits(i + 1), edits(i + 2)))
        Next
        Return dir
    End Function

    ' Starts the example interactively; drive gets the main window once it shows, and the run is
    ' ended (as the application's quitting ends it) when drive returns. Gives the run's result.
    Private Shared Function RunInteractive(ByVal dir As String, ByVal drive As Action(Of MainTabs)) As Integer
        Dim failure As Exception = Nothing
        Dim idle As EventHandler = Nothing
        idle = Sub(sender As Object, e As EventArgs)
                   Dim tabs As MainTabs = Application.OpenForms.OfType(Of MainTabs)().FirstOrDefault()
                   If tabs Is Nothing OrElse Not tabs.Visible Then Return
                   RemoveHandler Application.Idle, idle
                   Try
                       drive(tabs)
                   Catch ex As Exception
                       failure = ex
                   End Try
                   Application.ExitThread()
               End Sub
        ' A dialog left open for a whole period has no answer: it is closed and reported.
        Dim watchdog As New Timer With {.Interval = 10000}
        Dim seen As New List(Of Form)
        AddHandler watchdog.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.OfType(Of Form)().Where(Function(o) o.Modal).ToList()
                                          If seen.Contains(f) Then
                                              m_Unanswered = f.Text
                                              f.Close()
                                          End If
                                          seen.Add(f)
                                      Next
                                  End Sub
        m_Unanswered = Nothing
        AddHandler Application.Idle, idle
        watchdog.Start()
        Dim previous As TextWriter = Console.Out
        Console.SetOut(New StringWriter())
        Try
            Return Main.Run(New StartingArguments(Path.Combine(dir, "interactive", "TDXMXMLConf.xml"), Path.Combine(dir, "drawings", "floor.xml"), Nothing, Nothing, False))
        Finally
            Console.SetOut(previous)
            watchdog.Dispose()
            RemoveHandler Application.Idle, idle
            Dim pending As Integer = m_Answers.Count
            m_Answers.Clear()
            If failure IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
            Assert.Null(m_Unanswered)
            Assert.Equal(0, pending)
        End Try
    End Function

    ' The next dialogs that open get these answers, in order; each answer gets its dialog's form.
    Private Shared Sub Answer(ByVal ParamArray answers() As Action(Of Form))
        For Each a As Action(Of Form) In answers
            m_Answers.Enqueue(a)
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim dialog As Form = Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not m_Answered.Contains(f))
                                       If dialog Is Nothing Then Return
                                       timer.Stop()
                                       m_Answered.Add(dialog)
                                       Try
                                           m_Answers.Dequeue()(dialog)
                                       Catch ex As Exception
                                           m_Unanswered = dialog.Text & ": " & ex.Message
                                           dialog.Close()
                                       End Try
                                   End Sub
            timer.Start()
        Next
    End Sub

    ' Clicks the button of that text.
    Private Shared Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(f As Form) Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ' Gives the file name in the save dialog, and saves.
    Private Shared Function SaveAs(ByVal file As String) As Action(Of Form)
        Return Sub(f As Form)
                   Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   Press("Save")(f)
               End Sub
    End Function

    ' Waits, the messages running, until every answer is given.
    Private Shared Sub AwaitAnswers()
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        While m_Answers.Count > 0 AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal fits As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            Dim found As T = TryCast(c, T)
            If found IsNot Nothing AndAlso fits(found) Then Return found
            found = Find(c, fits)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Function Named(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return Find(Of T)(parent, Function(c) c.Name = name)
    End Function

    Private Shared Sub Click(ByVal parent As Control, ByVal name As String)
        Named(Of Button)(parent, name).PerformClick()
    End Sub

    ' Raises a control's event as the user's mouse or keys do (its On... method).
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Private Shared Function Screen(ByVal tabs As MainTabs, ByVal index As Integer) As CommonUI
        Return CType(Named(Of TabControl)(tabs, "tbNodes").TabPages(index).Controls(0), CommonUI)
    End Function

    ' Processes and approves the first screens.
    Private Shared Sub Approve(ByVal tabs As MainTabs, ByVal count As Integer)
        For i As Integer = 0 To count - 1
            Click(Screen(tabs, i), "btProcess")
            Click(Screen(tabs, i), "btApprove")
        Next
    End Sub

    ' Shows every object of the screen's tree and selects the one of that XML id.
    Private Shared Sub SelectObject(ByVal ui As CommonUI, ByVal xmlId As String)
        Named(Of TreeView)(ui, "tvHier").ExpandAll()
        ui.CurrentObjectByXmlId = xmlId
        Assert.Equal(xmlId, ui.CurrentObjectByXmlId)
    End Sub

    Private Shared Function Load(ByVal dir As String, ByVal name As String) As XmlDocument
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(dir, "drawings", name))
        Return doc
    End Function

    ' The object of the document that has an attribute of that value.
    Private Shared Function Find(ByVal xml As XmlNode, ByVal value As String) As XmlElement
        Return CType(xml.SelectSingleNode("//Hierarchy//HObject[ObjectAttr[@Value='" & value & "']]"), XmlElement)
    End Function

    <Fact>
    Public Sub EachApprovedScreenHandsItsOutputToTheNextAndTheLastApprovalWritesTheOutputAndLog()
        Dim dir As String = CopyExamples()
        Assert.Equal(0, RunInteractive(dir, Sub(tabs)
                                                 Dim pages As TabControl = Named(Of TabControl)(tabs, "tbNodes")
                                                 Assert.Equal(New String() {"Drawings", "Validation", "Matching"}, pages.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text))
                                                 For i As Integer = 0 To 2
                                                     Assert.Equal(i, pages.SelectedIndex)
                                                     Assert.Equal(ProcessingNodeUI.StateId.InputValid, Screen(tabs, i).ProcessingState)
                                                     Click(Screen(tabs, i), "btProcess")
                                                     Assert.Equal(ProcessingNodeUI.StateId.Ready, Screen(tabs, i).ProcessingState)
                                                     Assert.False(File.Exists(Path.Combine(dir, "drawings", "result.xml")))
                                                     Click(Screen(tabs, i), "btApprove")
                                                     Assert.Equal(ProcessingNodeUI.StateId.Approved, Screen(tabs, i).ProcessingState)
                                                     Assert.True(pages.TabPages(i).ImageIndex >= 0)
                                                 Next
                                                 Assert.True(File.Exists(Path.Combine(dir, "drawings", "result.xml")))
                                             End Sub))
        ' The drawings found, the spots renumbered and the objects matched.
        Dim result As XmlDocument = Load(dir, "result.xml")
        Assert.Equal("unc", Find(result, "B100-1-101").GetAttribute("Status"))
        Assert.Equal("add", Find(result, "B100-1-104").GetAttribute("Status"))
        Assert.NotNull(result.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']/PhysDoc/Spots//*[@id='1']"))
        Assert.Null(result.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']/PhysDoc/Spots//*[@id='101']"))
        Dim log As XmlDocument = Load(dir, "log.xml")
        Assert.Equal(3, log.SelectNodes("/Log/Node[@NodeName='Misc' or @NodeName='Validate' or @NodeName='Match']").Count)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowAsksFirstAndEndsTheRunUnfinished()
        Dim dir As String = CopyExamples()
        Assert.Equal(1, RunInteractive(dir, Sub(tabs)
                                                 Answer(Press("No"))
                                                 tabs.Close()
                                                 Assert.True(tabs.Visible)
                                                 Assert.False(tabs.IsUserAbort)
                                                 Answer(Press("Yes"))
                                                 tabs.Close()
                                                 Assert.True(tabs.IsUserAbort)
                                             End Sub))
        Assert.Contains("closed before the last approval", Load(dir, "log.xml").SelectSingleNode("//Error[@ID='RunFailed']").InnerText)
    End Sub

    ' Room 101 moved to the first floor in the database: matching finds it under the wrong parent
    ' and does what the BadParent action says.
    Private Shared Function BadParent(ByVal action As String) As String()
        Return New String() {"hdoc/hdoc.xml", "Value=""B100-1-101""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-1""/>", _
                             "Value=""B100-1-101""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-2""/>", _
                             "interactive/TDXMXMLConf.xml", "<Channel UpdateObjects=""1""/>", _
                             "<Channel UpdateObjects=""1""/><Actions><Event Id=""BadParent"" Action=""" & action & """/></Actions>"}
    End Function

    <Fact>
    Public Sub AnErrorOfAScreenOffersToContinueOrToAbortTheRun()
        Dim dir As String = CopyExamples(BadParent("abort"))
        Assert.Equal(1, RunInteractive(dir, Sub(tabs)
                                                 Approve(tabs, 2)
                                                 Answer(Press("Continue"))
                                                 Click(Screen(tabs, 2), "btProcess")
                                                 Assert.Equal(ProcessingNodeUI.StateId.InputValid, Screen(tabs, 2).ProcessingState)
                                                 Answer(Press("Abort"))
                                                 Try
                                                     Click(Screen(tabs, 2), "btProcess")
                                                 Catch ex As LanmelixException
                                                     ' As the message loop hands on what a button's handler throws.
                                                     Application.OnThreadException(ex)
                                                 End Try
                                                 Assert.True(tabs.IsUserAbort)
                                             End Sub))
        Assert.StartsWith("ABORT Key for object", Load(dir, "log.xml").SelectSingleNode("//Error[@ID='RunFailed']").InnerText)
    End Sub

    <Fact>
    Public Sub AnActionConfiguredAsAskIsChosenByTheUser()
        Dim dir As String = CopyExamples(BadParent("ask"))
        RunInteractive(dir, Sub(tabs)
                                Approve(tabs, 2)
                                Answer(Sub(f)
                                           Dim actions As ComboBox = Named(Of ComboBox)(f, "cbActions")
                                           actions.SelectedIndex = actions.Items.IndexOf("Skip")
                                           Press("OK")(f)
                                       End Sub)
                                Click(Screen(tabs, 2), "btProcess")
                                Assert.Equal(ProcessingNodeUI.StateId.Ready, Screen(tabs, 2).ProcessingState)
                                Assert.Null(Find(Screen(tabs, 2).ProcessedXml, "B100-1-101"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub APasswordAskedForIsEnteredOnceForAllNodes()
        Dim dir As String = CopyExamples("interactive/TDXMXMLConf.xml", "<HDocDB IniFile", "<HDocDB PasswordMode=""ask"" IniFile")
        Answer(Sub(f)
                   Named(Of TextBox)(f, "txtUserName").Text = "lanmelix"
                   Named(Of TextBox)(f, "txtPassword").Text = "hdoc"
                   Press("OK")(f)
               End Sub)
        RunInteractive(dir, Sub(tabs) Assert.Equal(3, Named(Of TabControl)(tabs, "tbNodes").TabCount))
    End Sub

    <Fact>
    Public Sub TheTreeShowsTheObjectsTheLegendStepsThroughAFiltersObjectsAndTheDocumentListLeadsToTheirObject()
        Dim dir As String = CopyExamples()
        RunInteractive(dir, Sub(tabs)
                                Dim ui As CommonUI = Screen(tabs, 0)
                                Click(ui, "btProcess")
                                Dim tree As TreeView = Named(Of TreeView)(ui, "tvHier")
                                Assert.Equal("BUILDING : B100", tree.Nodes(0).Text)
                                Dim legend As ListView = Named(Of ListView)(ui, "LegendView")
                                legend.Items(0).Selected = True
                                Assert.Equal("x2", ui.CurrentObjectByXmlId)
                                legend.Items(0).Selected = False
                                legend.Items(1).Selected = True
                                Assert.Equal("x3", ui.CurrentObjectByXmlId)
                                Dim toolbar As ToolBar = Named(Of ToolBar)(ui, "ToolBar1")
                                Raise(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(3)))
                                Assert.Equal("x6", ui.CurrentObjectByXmlId)
                                Raise(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(1)))
                                Assert.Equal("x5", ui.CurrentObjectByXmlId)

                                Dim docs As ListView = Find(Of ListView)(Named(Of Control)(ui, "lvDocs"), Function(l) True)
                                Assert.Equal(New String() {"DOC-B100", "DOC-B100-1", "DOC-B100-2"}, docs.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                docs.Items(0).Selected = True
                                Raise(docs, "OnDoubleClick", EventArgs.Empty)
                                Assert.Equal("x1", ui.CurrentObjectByXmlId)
                            End Sub)
    End Sub

    <Fact>
    Public Sub TheLogShowsTheCurrentObjectsEntriesOrAllWhereARowSelectsItsObject()
        Dim dir As String = CopyExamples()
        RunInteractive(dir, Sub(tabs)
                                Approve(tabs, 1)
                                Dim ui As CommonUI = Screen(tabs, 1)
                                Click(ui, "btProcess")
                                SelectObject(ui, "x4")
                                Dim grid As DataGrid = Find(Of DataGrid)(ui, Function(g) True)
                                Dim rows As Func(Of IEnumerable(Of String)) = Function() Enumerable.Range(0, grid.BindingContext(grid.DataSource).Count).Select(Function(r) CStr(grid(r, 1)))
                                Assert.Equal(New String() {"x4"}, rows().Distinct())
                                Raise(Named(Of CheckBox)(ui, "chCurrObj"), "OnClick", EventArgs.Empty)
                                Assert.Contains("x3", rows())
                                Dim row As Integer = rows().ToList().IndexOf("x6")
                                grid.CurrentRowIndex = row
                                Dim cell As Drawing.Rectangle = grid.GetCellBounds(row, 2)
                                ' The log takes the row under the mouse as the grid's, below the log's title.
                                Dim logControl As Control = Named(Of Control)(ui, "rtLog")
                                Cursor.Position = logControl.PointToScreen(New Drawing.Point(cell.X + 5, cell.Y + cell.Height \ 2 + Named(Of Label)(logControl, "labTitle").Height))
                                Raise(grid, "OnClick", EventArgs.Empty)
                                Assert.Equal("x6", ui.CurrentObjectByXmlId)
                            End Sub)
    End Sub

    <Fact>
    Public Sub AnAttributeIsEditedInPlaceAndApprovedIntoTheOutputOrReset()
        Dim dir As String = CopyExamples()
        RunInteractive(dir, Sub(tabs)
                                Dim ui As CommonUI = Screen(tabs, 0)
                                Click(ui, "btProcess")
                                SelectObject(ui, "x2")
                                Dim attributes As Control = Named(Of Control)(ui, "ObjectAttributesList")
                                Dim list As ListView = Named(Of ListView)(attributes, "lvAttrs")
                                Dim edit As Func(Of String, String) = Function(value)
                                                                          Dim item As ListViewItem = list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "FLOORID")
                                                                          Dim bounds As Drawing.Rectangle = list.GetItemRect(item.Index)
                                                                          Raise(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, list.Columns(0).Width + 10, bounds.Y + 2, 0))
                                                                          Raise(list, "OnDoubleClick", EventArgs.Empty)
                                                                          Dim box As TextBox = Named(Of TextBox)(attributes, "txEdit")
                                                                          box.Text = value
                                                                          Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                                          Return item.SubItems(1).Text
                                                                      End Function
                                Assert.Equal("B100-9", edit("B100-9"))
                                Answer(Press("Yes"))
                                Click(ui, "btReset")
                                Assert.Equal("B100-1", list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "FLOORID").SubItems(1).Text)
                                edit("B100-0")
                                Answer(Press("Yes"))
                                Click(ui, "btApprove")
                                Assert.Equal("B100-0", Find(Screen(tabs, 0).ProcessedXml, "x2").SelectSingleNode("ObjectAttr[@Name='FLOORID']/@Value").Value)
                            End Sub)
        Assert.NotNull(Load(dir, "log.xml").SelectSingleNode("/Log/Node[@NodeName='Misc']//Warning[@ID='ObjectAttributesChangedManually']"))
    End Sub

End Class
