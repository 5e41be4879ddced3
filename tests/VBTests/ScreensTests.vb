Imports System.Reflection
Imports System.Windows.Forms
Imports Torvirio.Lanmelix
Imports Torvirio.Lanmelix.Base

''' <summary>
''' The interactive run (Main.Run without /batch) and its node screens, driven as a user drives them,
''' on copies of examples/interactive, drawings and hdoc: the floor plan through MiscNode (Drawings,
''' UI4Generic), ValidateNode (Validation, UI4Validate), MatchingNode (Matching, UI4Match) and
''' UpdateNode (Update, UI4Update). The dialogs the screens open are answered in the order they open.
''' </summary>
Public Class ScreensTests

    ''' <summary>
    ''' Answers waiting for their dialogs, first in first out. The queue is shared by all tests, so
    ''' RunInteractive empties it after each run and counts what was left as a failure.
    ''' </summary>
    Private Shared ReadOnly m_Answers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' Dialogs whose answer is running. While an answer runs, a click in it can open another dialog
    ''' whose modal loop lets other answer timers tick; this list keeps them from taking the dialog
    ''' still being answered, so they find the new one.
    ''' </summary>
    Private Shared ReadOnly m_Answered As New List(Of Form)
    ''' <summary>
    ''' Set when a dialog had to be closed without an answer or its answer threw. RunInteractive
    ''' asserts it is still Nothing, so a failed assertion inside an answer fails the test.
    ''' </summary>
    Private Shared m_Unanswered As String

    ' A fresh folder holding interactive/, drawings/ and hdoc/ as examples/ has them, changed by the
    ' edits (file under the folder, text, its replacement, ...).
    Private Shared Function CopyExamples(ByVal ParamArray edits() As String) As String
        ' Unlike PipelineTests this gives the copy's root, since the tests reach into interactive,
        ' drawings and hdoc below it; edits come in threes, as BadParent builds them.
        Return Examples.CopyExamples(New String() {"interactive", "drawings", "hdoc"}, edits)
    End Function

    ' Starts the example interactively; drive gets the main window once it shows, and the run is
    ' ended (as the application's quitting ends it) when drive returns. Gives the run's result.
    Private Shared Function RunInteractive(ByVal dir As String, ByVal drive As Action(Of MainTabs)) As Integer
        Dim failure As Exception = Nothing
        Dim idle As EventHandler = Nothing
        ' Application.Idle is raised by the message loop the run starts, so drive runs on the
        ' window's own thread and may touch its controls directly. Idle passes before the main
        ' window is visible are ignored.
        idle = Sub(sender As Object, e As EventArgs)
                   Dim tabs As MainTabs = Application.OpenForms.OfType(Of MainTabs)().FirstOrDefault()
                   If tabs Is Nothing OrElse Not tabs.Visible Then Return
                   ' Unhooked before drive because drive's clicks open modal dialogs whose loops
                   ' go idle too; left hooked, drive would start again inside itself.
                   RemoveHandler Application.Idle, idle
                   Try
                       drive(tabs)
                   Catch ex As Exception
                       ' The exception must not leave the Idle handler, where the loop would
                       ' handle it; it is kept and thrown again once the run has returned.
                       failure = ex
                   End Try
                   ' Ends the message loop whether drive passed or failed, so RunPipeline returns
                   ' and the Finally block can report.
                   Application.ExitThread()
               End Sub
        ' A dialog left open for a whole period has no answer: it is closed and reported.
        Dim watchdog As New Timer With {.Interval = 10000}
        ' Modal forms seen on the previous tick. A form still open one tick later is closed, so a
        ' dialog without an answer lasts between one and two periods, that is 10 to 20 seconds.
        Dim seen As New List(Of Form)
        AddHandler watchdog.Tick, Sub()
                                      ' ToList takes a snapshot, as closing a form removes it from
                                      ' OpenForms while the loop runs.
                                      For Each f As Form In Application.OpenForms.OfType(Of Form)().Where(Function(o) o.Modal).ToList()
                                          If seen.Contains(f) Then
                                              m_Unanswered = f.Text
                                              f.Close()
                                          End If
                                          seen.Add(f)
                                      Next
                                  End Sub
        ' Cleared because the field is shared with the previous test.
        m_Unanswered = Nothing
        AddHandler Application.Idle, idle
        watchdog.Start()
        Try
            ' Blocks while the run's message loop turns, which is where the idle handler, the
            ' watchdog and the answer timers all fire.
            Return RunPipeline(Path.Combine(dir, "interactive", "TDXMXMLConf.xml"), Path.Combine(dir, "interactive", "floor.xml"), Nothing, False)
        Finally
            ' Runs whether or not the pipeline threw; the idle handler is removed again in case
            ' the main window never showed.
            watchdog.Dispose()
            RemoveHandler Application.Idle, idle
            ' Counted before clearing, so the next test starts with an empty queue while this one
            ' still fails on answers that found no dialog.
            Dim pending As Integer = m_Answers.Count
            m_Answers.Clear()
            ' A failure from drive comes first and keeps its original stack trace through
            ' ExceptionDispatchInfo; the dialog checks below would otherwise hide it.
            If failure IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
            Assert.Null(m_Unanswered)
            Assert.Equal(0, pending)
        End Try
    End Function

    ' The next dialogs that open get these answers, in order; each answer gets its dialog's form.
    Private Shared Sub Answer(ByVal ParamArray answers() As Action(Of Form))
        ' Each answer gets its own timer polling every 100 ms; the timer stops once it has handled
        ' a dialog.
        For Each a As Action(Of Form) In answers
            m_Answers.Enqueue(a)
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The last visible modal form in OpenForms not being
                                       ' answered already, which when dialogs nest is the one
                                       ' opened last.
                                       Dim dialog As Form = Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not m_Answered.Contains(f))
                                       If dialog Is Nothing Then Return
                                       timer.Stop()
                                       ' A dialog is answered once each time it shows (a save dialog shows again).
                                       m_Answered.Add(dialog)
                                       Try
                                           ' The head of the queue is taken, not necessarily the
                                           ' answer that started this timer. Whichever timer finds
                                           ' a dialog first gives it the oldest answer, so answers
                                           ' go to dialogs in the order the dialogs open.
                                           m_Answers.Dequeue()(dialog)
                                       Catch ex As Exception
                                           ' An answer that throws, such as an assertion or a
                                           ' control it cannot find, is recorded with the dialog's
                                           ' title and the dialog closed, so the run does not hang
                                           ' on it.
                                           m_Unanswered = dialog.Text & ": " & ex.Message
                                           dialog.Close()
                                       Finally
                                           m_Answered.Remove(dialog)
                                       End Try
                                   End Sub
            timer.Start()
        Next
    End Sub

    ' Clicks the button of that text.
    Private Shared Function Press(ByVal text As String) As Action(Of Form)
        ' Ampersands mark access keys and are removed before comparing, so Press("OK") also finds
        ' "&OK". With no such button, PerformClick is called on Nothing and the answer throws.
        Return Sub(f As Form) Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ' Gives the file name in the save dialog, and saves.
    Private Shared Function SaveAs(ByVal file As String) As Action(Of Form)
        Return Sub(f As Form)
                   ' The first ComboBox with DropDown style found in the dialog takes the file
                   ' name.
                   Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   Press("Save")(f)
               End Sub
    End Function

    ' Waits, the messages running, until every answer is given.
    Private Shared Sub AwaitAnswers()
        ' The answers run from timers, which only fire while messages are processed, so DoEvents
        ' keeps them going. After 10 seconds it gives up, and any answers left make RunInteractive
        ' fail.
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        While m_Answers.Count > 0 AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Depth first: each child is tested before its own children, and the first match in control
    ''' order wins. The parent itself is never tested, and Nothing means no match anywhere below.
    ''' </summary>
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
        ' Matches on Control.Name, not on the text shown.
        Return Find(Of T)(parent, Function(c) c.Name = name)
    End Function

    Private Shared Sub Click(ByVal parent As Control, ByVal name As String)
        ' A missing button makes Named return Nothing, so the click throws NullReferenceException.
        Named(Of Button)(parent, name).PerformClick()
    End Sub

    ' Raises a control's event as the user's mouse or keys do (its On... method).
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' The On... methods are protected, hence reflection with NonPublic. The lookup on the
        ' runtime type lets an override in the control's own class run, and a name with more than
        ' one overload would make GetMethod throw.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Private Shared Function Screen(ByVal tabs As MainTabs, ByVal index As Integer) As CommonUI
        ' Each tab page of tbNodes holds its node's screen as its first control; index counts
        ' screens, so nodes without a screen take no index.
        Return CType(Named(Of TabControl)(tabs, "tbNodes").TabPages(index).Controls(0), CommonUI)
    End Function

    ' Processes and approves the first screens.
    Private Shared Sub Approve(ByVal tabs As MainTabs, ByVal count As Integer)
        ' Approving a screen moves the run on to the next one, which is why screen i can be
        ' processed right after screen i-1 is approved; count 0 approves nothing.
        For i As Integer = 0 To count - 1
            Click(Screen(tabs, i), "btProcess")
            Click(Screen(tabs, i), "btApprove")
        Next
    End Sub

    ' Runs the example, approves the screens before the one of that index and processes it; drive
    ' gets the main window and that screen.
    Private Shared Sub OnScreen(ByVal dir As String, ByVal index As Integer, ByVal drive As Action(Of MainTabs, CommonUI))
        ' The run's result is not checked here; only the assertions in drive and the dialog checks
        ' in RunInteractive decide.
        RunInteractive(dir, Sub(tabs)
                                Approve(tabs, index)
                                Click(Screen(tabs, index), "btProcess")
                                drive(tabs, Screen(tabs, index))
                            End Sub)
    End Sub

    ' Shows every object of the screen's tree and selects the one of that XML id.
    Private Shared Sub SelectObject(ByVal ui As CommonUI, ByVal xmlId As String)
        ' Reading the id back fails the test at once when no tree object carries it, rather than
        ' at a later assertion.
        Named(Of TreeView)(ui, "tvHier").ExpandAll()
        ui.CurrentObjectByXmlId = xmlId
        Assert.Equal(xmlId, ui.CurrentObjectByXmlId)
    End Sub

    Private Shared Function Load(ByVal dir As String, ByVal name As String) As XmlDocument
        ' The interactive run writes result.xml and log.xml into the interactive folder of the
        ' copy.
        Return PipelineTests.Load(Path.Combine(dir, "interactive"), name)
    End Function

    <Fact>
    Public Sub EachApprovedScreenHandsItsOutputToTheNextAndTheLastFinishesTheImportAndWritesTheOutput()
        ' The plan's redlining in the database and in the input.
        Dim dir As String = CopyExamples("hdoc/hdoc.xml", "</Spots>", "</Spots><Redlining><svg:svg><svg:g id=""r1""/></svg:svg></Redlining>", _
                                         "interactive/floor.xml", "</Spots>", "</Spots><Redlining><svg:svg><svg:g id=""r2""/></svg:svg></Redlining>")
        Assert.Equal(0, RunInteractive(dir, Sub(tabs)
                                                 Dim pages As TabControl = Named(Of TabControl)(tabs, "tbNodes")
                                                 Assert.Equal(New String() {"Drawings", "Validation", "Matching", "Update"}, pages.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text))
                                                 For i As Integer = 0 To 3
                                                     ' Approving a screen selects the next tab, so each
                                                     ' pass finds its screen selected.
                                                     Assert.Equal(i, pages.SelectedIndex)
                                                     ' Each screen passes InputValid, then Ready after
                                                     ' processing, then Approved.
                                                     Assert.Equal(ProcessingNodeUI.StateId.InputValid, Screen(tabs, i).ProcessingState)
                                                     Click(Screen(tabs, i), "btProcess")
                                                     Assert.Equal(ProcessingNodeUI.StateId.Ready, Screen(tabs, i).ProcessingState)
                                                     Assert.False(File.Exists(Path.Combine(dir, "interactive", "result.xml")))
                                                     ' The answer is queued before the click because
                                                     ' PerformClick returns only after the dialog opened
                                                     ' by the last approval is closed.
                                                     If i = 3 Then Answer(Press("OK"))
                                                     Click(Screen(tabs, i), "btApprove")
                                                     Assert.Equal(ProcessingNodeUI.StateId.Approved, Screen(tabs, i).ProcessingState)
                                                     ' An approved tab gets an image; any non-negative
                                                     ' index counts.
                                                     Assert.True(pages.TabPages(i).ImageIndex >= 0)
                                                 Next
                                                 Assert.Equal("Finish", Named(Of Button)(Screen(tabs, 3), "btApprove").Text)
                                                 Assert.True(File.Exists(Path.Combine(dir, "interactive", "result.xml")))
                                             End Sub))
        ' The drawing found, the spots renumbered, the objects matched and imported.
        Dim result As XmlDocument = Load(dir, "result.xml")
        ' Room B100-1-104 is marked add in the result and ends up in the database file below.
        Assert.Equal("add", MatchingTests.Find(result, "B100-1-104").GetAttribute("Status"))
        ' The plan's spots carry new ids: 1 is present and 101 is gone.
        Assert.NotNull(result.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']/PhysDoc/Spots//*[@id='1']"))
        Assert.Null(result.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']/PhysDoc/Spots//*[@id='101']"))
        Assert.Contains("Value=""B100-1-104""", File.ReadAllText(Path.Combine(dir, "hdoc", "hdoc.xml")))
        ' The input's redlining is added to the database's, as the Redlining option is on by default.
        Assert.Equal(2, PipelineTests.Load(Path.Combine(dir, "hdoc"), "hdoc.xml").SelectNodes("//*[local-name()='Redlining']/*/*").Count)
        Dim log As XmlDocument = Load(dir, "log.xml")
        ' One log Node for each of the four screens' nodes.
        Assert.Equal(4, log.SelectNodes("/Log/Node[@NodeName='Misc' or @NodeName='Validate' or @NodeName='Match' or @NodeName='Update']").Count)
    End Sub

    <Fact>
    Public Sub NodesWithoutAScreenRunOnTheirOwnBeforeAndBetweenTheScreens()
        ' Removing the UIClass and Mode attributes from the first two nodes leaves those nodes
        ' without a screen.
        Dim dir As String = CopyExamples("interactive/TDXMXMLConf.xml", "UIClass=""Torvirio.Lanmelix.UI4Generic"" Mode=""WITH_ACTION""", "", _
                                         "interactive/TDXMXMLConf.xml", "UIClass=""Torvirio.Lanmelix.UI4Validate"" Mode=""WITH_ACTION""", "")
        RunInteractive(dir, Sub(tabs)
                                Assert.Equal(New String() {"Matching", "Update"}, Named(Of TabControl)(tabs, "tbNodes").TabPages.Cast(Of TabPage)().Select(Function(p) p.Text))
                                ' By the time the first screen is processed, the two nodes without
                                ' a screen have already run, as its processed document shows.
                                Click(Screen(tabs, 0), "btProcess")
                                ' The drawing found (MiscNode) and the spots renumbered (ValidateNode).
                                Dim plan As XmlElement = CType(Screen(tabs, 0).ProcessedXml.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']/PhysDoc"), XmlElement)
                                ' The drawing found is attached from a path ending in b100-1.gif.
                                Assert.EndsWith("b100-1.gif", plan.GetAttribute("AttachFrom"))
                                Assert.NotNull(plan.SelectSingleNode("Spots//*[@id='1']"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowAsksFirstAndEndsTheRunUnfinished()
        Dim dir As String = CopyExamples()
        Assert.Equal(1, RunInteractive(dir, Sub(tabs)
                                                 ' Close asks first and waits in that question, so
                                                 ' the answer is queued before each Close.
                                                 Answer(Press("No"))
                                                 tabs.Close()
                                                 ' No keeps the window open and the run alive.
                                                 Assert.True(tabs.Visible)
                                                 Assert.False(tabs.IsUserAbort)
                                                 Answer(Press("Yes"))
                                                 tabs.Close()
                                                 ' Yes closes it and marks the run aborted, which
                                                 ' gives result 1 and a RunFailed error in the log.
                                                 Assert.True(tabs.IsUserAbort)
                                             End Sub))
        Assert.Contains("closed before the last approval", Load(dir, "log.xml").SelectSingleNode("//Error[@ID='RunFailed']").InnerText)
    End Sub

    ' Room 101 moved to the first floor in the database: matching finds it under the wrong parent
    ' and does what the BadParent action says.
    Private Shared Function BadParent(ByVal action As String) As String()
        ' The search text is the ROOMID line, a line feed and the FLOORID line indented six
        ' spaces, so it matches only room 101's attributes laid out exactly that way. The second
        ' edit adds an Actions element after the configuration's Channel element.
        Return New String() {"hdoc/hdoc.xml", "Value=""B100-1-101""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-1""/>", _
                             "Value=""B100-1-101""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-2""/>", _
                             "interactive/TDXMXMLConf.xml", "<Channel UpdateObjects=""1""/>", _
                             "<Channel UpdateObjects=""1""/><Actions><Event Id=""BadParent"" Action=""" & action & """/></Actions>"}
    End Function

    <Fact>
    Public Sub AnErrorOfAScreenOffersToContinueOrToAbortTheRun()
        Dim dir As String = CopyExamples(BadParent("abort"))
        Assert.Equal(1, RunInteractive(dir, Sub(tabs)
                                                 ' The first two screens are approved, so screen 2,
                                                 ' matching, is the one that meets the bad parent.
                                                 Approve(tabs, 2)
                                                 ' The first error dialog is answered with Continue:
                                                 ' processing stops, and the screen stays InputValid
                                                 ' so it can be processed again.
                                                 Answer(Press("Continue"))
                                                 Click(Screen(tabs, 2), "btProcess")
                                                 Assert.Equal(ProcessingNodeUI.StateId.InputValid, Screen(tabs, 2).ProcessingState)
                                                 ' Processing again raises the same error; Abort
                                                 ' makes the click throw.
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
                                ' With the action ask, a dialog offers the actions in cbActions;
                                ' Skip is chosen by its text, so room 101 is left out of the
                                ' processed document.
                                Answer(Sub(f)
                                           Dim actions As ComboBox = Named(Of ComboBox)(f, "cbActions")
                                           actions.SelectedIndex = actions.Items.IndexOf("Skip")
                                           Press("OK")(f)
                                       End Sub)
                                Click(Screen(tabs, 2), "btProcess")
                                Assert.Equal(ProcessingNodeUI.StateId.Ready, Screen(tabs, 2).ProcessingState)
                                Assert.Null(MatchingTests.Find(Screen(tabs, 2).ProcessedXml, "B100-1-101"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub APasswordAskedForIsEnteredOnceForAllNodes()
        Dim dir As String = CopyExamples("interactive/TDXMXMLConf.xml", "<HDocDB IniFile", "<HDocDB PasswordMode=""ask"" IniFile")
        ' Queued before the run starts, as the password is asked for before drive gets the window.
        ' All four screens being built from this one answer shows it is entered once.
        Answer(Sub(f)
                   Named(Of TextBox)(f, "txtUserName").Text = "lanmelix"
                   Named(Of TextBox)(f, "txtPassword").Text = "hdoc"
                   Press("OK")(f)
               End Sub)
        RunInteractive(dir, Sub(tabs) Assert.Equal(4, Named(Of TabControl)(tabs, "tbNodes").TabCount))
    End Sub

    <Fact>
    Public Sub TheTreeShowsTheObjectsTheLegendStepsThroughAFiltersObjectsAndTheDocumentListLeadsToTheirObject()
        OnScreen(CopyExamples(), 0, Sub(tabs, ui)
                                Dim tree As TreeView = Named(Of TreeView)(ui, "tvHier")
                                Assert.Equal("BUILDING : B100", tree.Nodes(0).Text)
                                Dim legend As ListView = Named(Of ListView)(ui, "LegendView")
                                ' Selecting a legend entry changes the current object. Entry 0 is
                                ' deselected first so that only one entry is selected when entry 1
                                ' is.
                                legend.Items(0).Selected = True
                                Assert.Equal("x2", ui.CurrentObjectByXmlId)
                                legend.Items(0).Selected = False
                                legend.Items(1).Selected = True
                                Assert.Equal("x3", ui.CurrentObjectByXmlId)
                                Dim toolbar As ToolBar = Named(Of ToolBar)(ui, "ToolBar1")
                                ' Toolbar buttons are addressed by index, so adding or moving a
                                ' button changes which one these clicks reach.
                                Raise(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(3)))
                                Assert.Equal("x6", ui.CurrentObjectByXmlId)
                                Raise(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(1)))
                                Assert.Equal("x5", ui.CurrentObjectByXmlId)

                                ' lvDocs is a container; the document list is the first ListView
                                ' inside it.
                                Dim docs As ListView = Find(Of ListView)(Named(Of Control)(ui, "lvDocs"), Function(l) True)
                                Assert.Equal(New String() {"DOC-B100-1"}, docs.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                docs.Items(0).Selected = True
                                Raise(docs, "OnDoubleClick", EventArgs.Empty)
                                Assert.Equal("x2", ui.CurrentObjectByXmlId)
                            End Sub)
    End Sub

    <Fact>
    Public Sub TheLogShowsTheCurrentObjectsEntriesOrAllWhereARowSelectsItsObject()
        OnScreen(CopyExamples(), 1, Sub(tabs, ui)
                                SelectObject(ui, "x4")
                                Dim grid As DataGrid = Find(Of DataGrid)(ui, Function(g) True)
                                ' Counts rows through the grid's CurrencyManager for its data
                                ' source, read afresh on each call; column 1 holds each entry's
                                ' XML id.
                                Dim rows As Func(Of IEnumerable(Of String)) = Function() Enumerable.Range(0, grid.BindingContext(grid.DataSource).Count).Select(Function(r) CStr(grid(r, 1)))
                                ' With the current-object filter on, every entry belongs to x4.
                                Assert.Equal(New String() {"x4"}, rows().Distinct())
                                ' Clicking the check box turns the filter off, and entries of
                                ' other objects show.
                                Raise(Named(Of CheckBox)(ui, "chCurrObj"), "OnClick", EventArgs.Empty)
                                Assert.Contains("x3", rows())
                                Dim row As Integer = rows().ToList().IndexOf("x6")
                                grid.CurrentRowIndex = row
                                Dim cell As Drawing.Rectangle = grid.GetCellBounds(row, 2)
                                ' The log takes the row under the mouse as the grid's, below the log's title.
                                Dim logControl As Control = Named(Of Control)(ui, "rtLog")
                                ' Cursor.Position moves the real pointer, so this needs the window
                                ' on screen. The point is 5 pixels into the row's cell of column
                                ' 2, at half its height, pushed down by the title label's height.
                                Cursor.Position = logControl.PointToScreen(New Drawing.Point(cell.X + 5, cell.Y + cell.Height \ 2 + Named(Of Label)(logControl, "labTitle").Height))
                                Raise(grid, "OnClick", EventArgs.Empty)
                                Assert.Equal("x6", ui.CurrentObjectByXmlId)
                            End Sub)
    End Sub

    <Fact>
    Public Sub AnAttributeIsEditedInPlaceAndApprovedIntoTheOutputOrReset()
        Dim dir As String = CopyExamples()
        OnScreen(dir, 0, Sub(tabs, ui)
                                SelectObject(ui, "x2")
                                Dim attributes As Control = Named(Of Control)(ui, "ObjectAttributesList")
                                Dim list As ListView = Named(Of ListView)(attributes, "lvAttrs")
                                Dim edit As Func(Of String, String) = Function(value)
                                                                          Dim item As ListViewItem = list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "FLOORID")
                                                                          Dim bounds As Drawing.Rectangle = list.GetItemRect(item.Index)
                                                                          ' The mouse goes down 10 pixels past the first
                                                                          ' column and 2 below the row's top, so the
                                                                          ' double-click that follows opens the editor on the
                                                                          ' value column.
                                                                          Raise(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, list.Columns(0).Width + 10, bounds.Y + 2, 0))
                                                                          Raise(list, "OnDoubleClick", EventArgs.Empty)
                                                                          Dim box As TextBox = Named(Of TextBox)(attributes, "txEdit")
                                                                          box.Text = value
                                                                          ' Enter commits the text; the function returns what
                                                                          ' the list then shows for FLOORID.
                                                                          Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                                          Return item.SubItems(1).Text
                                                                      End Function
                                Assert.Equal("B100-9", edit("B100-9"))
                                ' Reset asks for confirmation, then shows FLOORID as it was,
                                ' B100-1.
                                Answer(Press("Yes"))
                                Click(ui, "btReset")
                                Assert.Equal("B100-1", list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "FLOORID").SubItems(1).Text)
                                edit("B100-0")
                                ' Approving an edited screen asks first; the edited value reaches
                                ' the processed document, and the log gets a warning about the
                                ' manual change.
                                Answer(Press("Yes"))
                                Click(ui, "btApprove")
                                Assert.Equal("B100-0", MatchingTests.Value(MatchingTests.Find(Screen(tabs, 0).ProcessedXml, "x2"), "FLOORID"))
                            End Sub)
        Assert.NotNull(Load(dir, "log.xml").SelectSingleNode("/Log/Node[@NodeName='Misc']//Warning[@ID='ObjectAttributesChangedManually']"))
    End Sub

    <Fact>
    Public Sub MatchReadsTheSiblingsFromTheDatabaseAndMatchesAnObjectToOneOfThemOrToANewKey()
        ' Adds a database room B100-1-105 on floor B100-1, which becomes a sibling to match
        ' against.
        Dim dir As String = CopyExamples("hdoc/hdoc.xml", "<Objects>", _
                                         "<Objects><DBObject Type=""ROOM""><ObjectAttr Name=""ROOMID"" Value=""B100-1-105""/><ObjectAttr Name=""FLOORID"" Value=""B100-1""/></DBObject>")
        OnScreen(dir, 2, Sub(tabs, ui)
                                SelectObject(ui, "x5")
                                Click(ui, "btSiblings")
                                Dim siblings As ComboBox = Named(Of ComboBox)(ui, "cbSiblings")
                                ' Sorted before comparing, so the test does not depend on the
                                ' order the database gives.
                                Assert.Equal(New String() {"B100-1-101", "B100-1-102", "B100-1-105"}, siblings.Items.Cast(Of Object)().Select(Function(o) siblings.GetItemText(o)).OrderBy(Function(t) t))
                                siblings.SelectedItem = siblings.Items.Cast(Of Object)().First(Function(o) siblings.GetItemText(o) = "B100-1-105")
                                Click(ui, "btMatch")
                                SelectObject(ui, "x6")
                                Answer(Sub(f)
                                           ' btNew asks for the new key in a dialog; the first
                                           ' TextBox found in it takes the key.
                                           Find(Of TextBox)(f, Function(t) True).Text = "B100-1-150"
                                           Press("OK")(f)
                                       End Sub)
                                Click(ui, "btNew")
                                ' Approving asks first; afterwards x5 sits on the chosen sibling
                                ' and x6 on the new key.
                                Answer(Press("Yes"))
                                Click(ui, "btApprove")
                                Assert.Equal("x5", MatchingTests.Value(MatchingTests.Find(ui.ProcessedXml, "B100-1-105"), "XMLID"))
                                Assert.Equal("x6", MatchingTests.Value(MatchingTests.Find(ui.ProcessedXml, "B100-1-150"), "XMLID"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub FieldsChosenForMatchingCanFitSeveralDatabaseObjectsOfWhichTheUserChoosesOne()
        ' Room 103 is named Office (room 104 Store), and the database's room 201, also Office, moves to
        ' their floor.
        Dim dir As String = CopyExamples("interactive/floor.xml", "Value=""x5""/>", "Value=""x5""/><ObjectAttr Name=""NAME"" Value=""Office""/>", _
                                         "interactive/floor.xml", "Value=""x6""/>", "Value=""x6""/><ObjectAttr Name=""NAME"" Value=""Store""/>", _
                                         "hdoc/hdoc.xml", "Council chamber", "Office", _
                                         "hdoc/hdoc.xml", "Value=""B100-2-201""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-2""/>", _
                                         "Value=""B100-2-201""/>" & vbLf & "      <ObjectAttr Name=""FLOORID"" Value=""B100-1""/>")
        OnScreen(dir, 2, Sub(tabs, ui)
                                ' Before field matching, room 103 has no match and is added.
                                Assert.Equal("add", MatchingTests.Find(ui.ProcessedXml, "B100-1-103").GetAttribute("Status"))
                                Answer(Sub(f)
                                           ' The field dialog: class ROOM, and NAME moved from all
                                           ' fields to the chosen ones with >.
                                           Named(Of ComboBox)(f, "cbClass").SelectedItem = "ROOM"
                                           Named(Of ListView)(f, "lvAllFields").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "NAME").Selected = True
                                           Press(">")(f)
                                           Press("OK")(f)
                                       End Sub)
                                Click(ui, "btMatchFields")
                                ' Processing asks first, then lists every database object fitting
                                ' the chosen fields; the two answers are queued in that order.
                                Answer(Press("Yes"), Sub(f)
                                                         Dim found As ListView = Named(Of ListView)(f, "lvMatchObject")
                                                         ' A failing assertion here is reported through
                                                         ' m_Unanswered.
                                                         Assert.Equal(New String() {"B100-1-102", "B100-2-201"}, found.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t))
                                                         found.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "B100-2-201").Selected = True
                                                         Press("OK")(f)
                                                     End Sub)
                                Click(ui, "btProcess")
                                ' x5 goes to the object the user chose, not to B100-1-102, which
                                ' fit as well.
                                Assert.Equal("x5", MatchingTests.Value(MatchingTests.Find(ui.ProcessedXml, "B100-2-201"), "XMLID"))

                                ' A field removed and then cancelled stays chosen.
                                Dim chooseRoom As Func(Of Form, ListView) = Function(f)
                                                                                ' Choosing the class fills lvMatchFields with the
                                                                                ' fields chosen for it.
                                                                                Named(Of ComboBox)(f, "cbClass").SelectedItem = "ROOM"
                                                                                Return Named(Of ListView)(f, "lvMatchFields")
                                                                            End Function
                                Answer(Sub(f)
                                           chooseRoom(f).Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "NAME").Selected = True
                                           Press("<")(f)
                                           Press("Cancel")(f)
                                       End Sub)
                                Click(ui, "btMatchFields")
                                Answer(Sub(f)
                                           Assert.Contains("NAME", chooseRoom(f).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                           Press("Cancel")(f)
                                       End Sub)
                                Click(ui, "btMatchFields")
                            End Sub)
    End Sub

    <Fact>
    Public Sub TheMatchedDocumentIsImportedOrIgnored()
        OnScreen(CopyExamples(), 2, Sub(tabs, ui)
                                ' Documents are imported by default.
                                Assert.True(Named(Of RadioButton)(ui, "rbDocImport").Checked)
                                Named(Of RadioButton)(ui, "rbDocIgnore").PerformClick()
                                ' Reset shows the updated document as imported again, its status as it was.
                                Answer(Press("Yes"))
                                Click(ui, "btReset")
                                ' After reset the screen holds no unsaved changes.
                                Assert.False(ui.IsDirty)
                                Named(Of RadioButton)(ui, "rbDocIgnore").PerformClick()
                                Answer(Press("Yes"))
                                Click(ui, "btApprove")
                                ' Ignored, the document's status becomes unc in the processed
                                ' document.
                                Assert.Equal("unc", CType(ui.ProcessedXml.SelectSingleNode("//LogDoc[@ID='DOC-B100-1']"), XmlElement).GetAttribute("Status"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub TheSpotViewsShowTheObjectsSpotsByLayerAndZoomAndScrollTogether()
        OnScreen(CopyExamples(), 1, Sub(tabs, ui)
                                SelectObject(ui, "x3")
                                Dim input As SpotView = Named(Of SpotView)(ui, "svInput")
                                Dim output As SpotView = Named(Of SpotView)(ui, "svOutput")
                                Assert.NotNull(input.SpotList)
                                Assert.NotNull(output.SpotList)
                                Dim tools As ToolBar = Named(Of ToolBar)(ui, "VToolBar")
                                ' Each button is raised as a click would raise it; the steps below
                                ' rely on the current order of VToolBar's buttons.
                                Dim press As Action(Of Integer) = Sub(i) Raise(tools, "OnButtonClick", New ToolBarButtonClickEventArgs(tools.Buttons(i)))
                                ' Button 3 leaves the list for a single spot of the object.
                                press(3)
                                Assert.Null(input.SpotList)
                                Assert.NotNull(input.SpotId)
                                ' The configuration lists BRA and NTA only; NTA shows the room's other spot.
                                Dim braSpot As String = input.SpotId
                                press(5)
                                Assert.NotNull(input.SpotId)
                                Assert.NotEqual(braSpot, input.SpotId)
                                ' Button 2 returns to the list.
                                press(2)
                                Assert.NotNull(input.SpotList)
                                ' Buttons 7 and 8 zoom both views together, to 1.1 and back to
                                ' 1.0, compared to six decimals.
                                press(7)
                                Assert.Equal(1.1, input.Zoom, 6)
                                Assert.Equal(1.1, output.Zoom, 6)
                                press(8)
                                Assert.Equal(1.0, output.Zoom, 6)

                                ' A zoom box drawn in one view zooms both onto it.
                                Dim picture As Control = Named(Of Control)(input, "SpotPicture")
                                Raise(picture, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
                                ' The drag spans a quarter of the picture's width and height, so
                                ' fitting it into the view gives a zoom of about 4, checked to one
                                ' decimal: a 400-pixel-wide picture gives a 100-pixel box.
                                Raise(picture, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 20 + picture.Width \ 4, 20 + picture.Height \ 4, 0))
                                Raise(picture, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 20 + picture.Width \ 4, 20 + picture.Height \ 4, 0))
                                Assert.Equal(4.0, input.Zoom, 1)
                                Assert.Equal(input.Zoom, output.Zoom)
                                ' Both views show the same part of the drawing after the zoom.
                                Assert.Equal(input.HorizontalPosition, output.HorizontalPosition)
                                Assert.Equal(input.VerticalPosition, output.VerticalPosition)

                                Dim bar As ScrollBar = Named(Of ScrollBar)(output, "HorizontalScrollBar")
                                ' Setting Value does not raise Scroll, so the event is raised by
                                ' hand as the user's scrolling would.
                                bar.Value += bar.SmallChange
                                Raise(bar, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, bar.Value))
                                ' Only the horizontal position moves, and the input view follows
                                ' the output view.
                                Assert.NotEqual(output.VerticalPosition, output.HorizontalPosition)
                                Assert.Equal(output.HorizontalPosition, input.HorizontalPosition)
                            End Sub)
    End Sub

    <Fact>
    Public Sub SuperEditChangesAreAcceptedIntoTheSpotsAndTheScreenIsValidatedAgain()
        ' A spot with negative coordinates, and a link to an object the input lacks.
        Dim dir As String = CopyExamples("interactive/floor.xml", "0,0 6,0 6,5 0,5", "-6,-5 0,-5 0,0 -6,0", "interactive/floor.xml", "</SpotObjLinks>", _
                                         "<Link><Spot LogDocID=""DOC-B100-1"" SpotID=""107""/><DBObject Type=""ROOM""><ObjectAttr Name=""ROOMID"" Value=""X""/></DBObject></Link></SpotObjLinks>")
        OnScreen(dir, 1, Sub(tabs, ui)
                                SelectObject(ui, "x3")
                                Answer(Press("Yes"))
                                Dim tools As ToolBar = Named(Of ToolBar)(ui, "VToolBar")
                                ' Button 0 starts the super edit, whose confirmation is queued
                                ' above; AwaitAnswers makes sure it has been given before the
                                ' checks.
                                Raise(tools, "OnButtonClick", New ToolBarButtonClickEventArgs(tools.Buttons(0)))
                                AwaitAnswers()
                                ' Accepting writes a TCD file in drawings/raster.
                                Assert.True(File.Exists(Path.Combine(dir, "drawings", "raster", "b100-1.TCD")))
                                ' The screen is validated again and ends Invalid. Approving it
                                ' still needs only the confirmation, and the next screen accepts
                                ' the output.
                                Assert.Equal(ProcessingNodeUI.StateId.Invalid, ui.ProcessingState)
                                Answer(Press("Yes"))
                                Click(ui, "btApprove")
                                Assert.Equal(ProcessingNodeUI.StateId.InputValid, Screen(tabs, 2).ProcessingState)
                            End Sub)
        ' The unchanged spots are not logged as changed.
        Assert.Null(Load(dir, "log.xml").SelectSingleNode("//Warning[@ID='ObjectSpotsChange']"))
    End Sub

    <Fact>
    Public Sub ShowStatisticsOpensTheStatisticsAndReportsWhichSaveAsXmlHtmlOrCsv()
        Dim dir As String = CopyExamples()
        Dim files() As String = {"statistics.html", "added.csv", "deleted.xml"}
        OnScreen(dir, 2, Sub(tabs, ui)
                                ' One call queues four answers: the statistics window, then the
                                ' three save dialogs its Save presses open, each nested inside the
                                ' first answer.
                                Answer(Sub(f)
                                           Dim pages As TabControl = Named(Of TabControl)(f, "tabStatsAndReports")
                                           Assert.Equal(3, pages.TabCount)
                                           Assert.Equal(New String() {"BUILDING", "FLOOR", "ROOM"}, Named(Of ListView)(f, "lvAdded").Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text))
                                           For i As Integer = 0 To 2
                                               pages.SelectedIndex = i
                                               ' Each page's Save opens a save dialog, answered by
                                               ' the next SaveAs in turn: statistics.html,
                                               ' added.csv, deleted.xml.
                                               Press("Save")(f)
                                           Next
                                           Press("Close")(f)
                                       End Sub, SaveAs(Path.Combine(dir, files(0))), SaveAs(Path.Combine(dir, files(1))), SaveAs(Path.Combine(dir, files(2))))
                                ' btStatGen sits on the main window, not on a screen.
                                Click(tabs, "btStatGen")
                            End Sub)
        Assert.Contains("<html>", File.ReadAllText(Path.Combine(dir, files(0))))
        Assert.Contains("""BUILDING"",""FLOOR"",""ROOM""", File.ReadAllText(Path.Combine(dir, files(1))))
        ' Load looks in the interactive folder, so .. leads back to the copy's root, where the
        ' file was saved.
        Assert.Equal("DeletedObjects", Load(dir, Path.Combine("..", files(2))).DocumentElement.Name)
    End Sub

End Class
