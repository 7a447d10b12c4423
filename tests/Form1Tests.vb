Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program shows it, on a settings file of the test's own, and plays the user:
''' clicks, edits and the answers to its dialogs.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a fresh random folder, so the servers file and any file a browse
    ''' test writes never carry over from another test.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly serversFile As String = Path.Combine(folder, "Servers.xml")
    ''' <summary>
    ''' The exact tooltip the form gives a row whose address gets no answer; the tests compare it
    ''' letter for letter, spelling included.
    ''' </summary>
    Private Const Unavailable As String = "Server is unavalible, presumably offline"
    Private form As Form1
    ''' <summary>
    ''' The latest answering timer, kept so Dispose can stop it if a test ends while answers are
    ''' still queued.
    ''' </summary>
    Private answering As Windows.Forms.Timer

    ''' <summary>
    ''' Shared because the environment variables pointing at it are set once per process, and every
    ''' test in the class uses the same settings store.
    ''' </summary>
    Private Shared ReadOnly home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>
    ''' Runs once, before the first instance, so the store location is fixed before any test touches
    ''' My.Settings.
    ''' </summary>
    Shared Sub New()
        ' The settings store goes under a home of the tests' own.
        Environment.SetEnvironmentVariable("HOME", home)
        ' Set to the usual place under the new home, so a value inherited from the environment
        ' cannot send the store elsewhere.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(home, ".local", "share"))
    End Sub

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Each test starts on an empty settings store, as the program's first start does.
        If Directory.Exists(home) Then Directory.Delete(home, True)
        ' Reloading after the delete drops values kept in memory by the previous test and reads
        ' the defaults of an empty store.
        My.Settings.Reload()
        ' Only assigned in memory, not saved; Form1 reads its server list from this path.
        My.Settings.SettingsFile = serversFile
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first, so a pending tick cannot go looking for dialogs while the form is
        ' being disposed.
        If answering IsNot Nothing Then answering.Dispose()
        If form IsNot Nothing Then form.Dispose()
        Directory.Delete(folder, True)
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    ''' <summary>
    ''' Writes the servers (name, address, timeout, monitor, alert), if any, to the settings file
    ''' and shows the form.
    ''' </summary>
    Private Sub Start(ParamArray servers As String()())
        ' With no servers the file is left as it is, so a test can write its own file, or start
        ' again on the file a previous close saved.
        If servers.Length > 0 Then
            ' Each inner array becomes one Settings element, with indices 0 to 4 giving name,
            ' address, timeout, monitor and alert; an array with fewer than five items throws
            ' here.
            Dim xml = <DocumentElement><%= From s In servers Select
                                           <Settings>
                                               <servName><%= s(0) %></servName>
                                               <servAddress><%= s(1) %></servAddress>
                                               <servTimeout><%= s(2) %></servTimeout>
                                               <servActive><%= s(3) %></servActive>
                                               <servAlert><%= s(4) %></servAlert>
                                           </Settings> %></DocumentElement>
            xml.Save(serversFile)
        End If
        form = New Form1
        form.Show()
        ' Runs the messages queued by Show, so the grid and tray icon are ready before the test
        ' looks at them.
        Application.DoEvents()
    End Sub

    ''' <summary>Calls an object's own On... method, as its event would.</summary>
    Private Shared Sub Raise(target As Object, method As String, ParamArray args As Object())
        ' Finds a non-public instance method by name. A missing name makes GetMethod return
        ' Nothing, so Invoke fails. An exception thrown inside the method comes back wrapped in a
        ' TargetInvocationException.
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Sub

    Private Sub Tick()
        ' Stopping the timer first keeps it from firing again during the test, so each call gives
        ' exactly one ping pass, finished when the call returns.
        form.tmrPINGER.Stop()
        Raise(form.tmrPINGER, "OnTick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Answers the next dialogs in turn: a button's text, or for a file dialog the path to open.
    ''' </summary>
    Private Sub Answer(ParamArray answers As String())
        ' A modal dialog blocks the test in its own message loop, so the answers come from a Forms
        ' timer that ticks inside that loop; Answer must be called before the action that opens
        ' the dialog.
        Dim queue As New Queue(Of String)(answers)
        Dim timer As New Windows.Forms.Timer With {.Interval = 300}
        answering = timer
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    ' Answers at most one modal form per tick, then waits 300 ms, so each
                    ' following dialog has time to open before it gets the next answer.
                    If dialog.Modal AndAlso queue.Count > 0 Then
                        Dim controls = AllControls(dialog)
                        Dim answer As String = queue.Dequeue()
                        ' A rooted path marks a file dialog: the path goes into its editable combo
                        ' box, and then its Open button is clicked.
                        If Path.IsPathRooted(answer) Then
                            controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                            answer = "Open"
                        End If
                        ' Ampersands are removed because they only mark mnemonic keys in button
                        ' text; First throws if no button matches.
                        controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
                        Exit For
                    End If
                Next
                ' With answers still queued the timer keeps ticking, even while no dialog is open.
                If queue.Count = 0 Then timer.Dispose()
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Depth first, each control before its children; the parent itself is not in the list.
    ''' </summary>
    Private Shared Function AllControls(parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

    ''' <summary>Pumps the form's messages, its own timer included, for the given time.</summary>
    Private Shared Sub Pump(milliseconds As Integer)
        ' Real time passes while messages run, so the form's own timer fires at its set interval;
        ' the 20 ms sleep keeps the loop from spinning.
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Function Cell(row As Integer, column As Integer) As DataGridViewCell
        Return form.dgvServers.Rows(row).Cells(column)
    End Function

    Private Function Values(row As Integer) As IEnumerable(Of Object)
        ' Values in column order: text columns hold strings and the check box columns hold
        ' Booleans, as the asserts show.
        Return form.dgvServers.Rows(row).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)
    End Function

    Private Sub ClickRowHeader(row As Integer)
        ' Column -1 is the row header; a single left click at 0,0.
        Raise(form.dgvServers, "OnRowHeaderMouseClick", New DataGridViewCellMouseEventArgs(-1, row, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
    End Sub

    ''' <summary>Types a value into a cell as the user would.</summary>
    Private Sub Edit(row As Integer, column As Integer, text As String)
        form.dgvServers.CurrentCell = Cell(row, column)
        ' BeginEdit(True) selects the existing text, and EndEdit commits the new text through the
        ' grid, so the form's end-of-edit handling runs, which setting Cell.Value directly would
        ' skip.
        form.dgvServers.BeginEdit(True)
        form.dgvServers.EditingControl.Text = text
        form.dgvServers.EndEdit()
    End Sub

    <Fact>
    Public Sub StartShowsTheWindowTabsAndTrayIcon()
        Start()
        Assert.Equal("ServerWatch 4", form.Text)
        Assert.Equal({"Server Display", "Options", "About"}, form.tbcMain.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.NotNull(form.ntfyTray.Icon)
        Assert.True(form.ntfyTray.Visible)
    End Sub

    <Fact>
    Public Sub LoadFillsTheGridWithCheckBoxesThatShowTheFile()
        Start({"Local", "127.0.0.1", "250", "True", "False"}, {"Web", "localhost", "900", "False", "True"})
        ' Two rows from the file plus the grid's empty new-row line at the bottom.
        Assert.Equal(3, form.dgvServers.Rows.Count)
        Assert.Equal({"Local", "127.0.0.1", "250", True, False}, Values(0))
        Assert.Equal({"Web", "localhost", "900", False, True}, Values(1))
    End Sub

    <Fact>
    Public Sub LoadGivesMissingFieldsTheirDefaults()
        ' What a blank cell leaves in the file when the grid is saved: no element at all.
        File.WriteAllText(serversFile, "<DocumentElement><Settings><servName>Local</servName><servAddress>127.0.0.1</servAddress><servTimeout>900</servTimeout><servActive>True</servActive><servAlert>True</servAlert></Settings>" &
                          "<Settings><servName>Bare</servName><servAddress>localhost</servAddress></Settings></DocumentElement>")
        Start()
        ' The row missing its timeout, monitor and alert loads with "250", False and False; row 0
        ' only shows that complete rows still load.
        Assert.Equal({"Bare", "localhost", "250", False, False}, Values(1))
    End Sub

    <Fact>
    Public Sub TimerColoursTheMonitoredRows()
        ' One row answers, one cannot resolve (the .invalid domain is reserved), and one is not
        ' monitored.
        Start({"Local", "127.0.0.1", "250", "True", "False"}, {"Typo", "nosuchhost.invalid", "250", "True", "False"}, {"Idle", "127.0.0.1", "250", "False", "False"})
        Pump(500)
        Assert.Equal(Color.Empty, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
        ' No colour after 500 ms, but the interval is 10000 after 2000 ms, so the first pass ran
        ' in between with a shorter interval, which it then set to ten seconds.
        Pump(1500)
        Assert.Equal(10000, form.tmrPINGER.Interval)
        Assert.Equal(Color.Green, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
        Assert.StartsWith("Ping (ms): ", Cell(0, 1).ToolTipText)
        Assert.Equal(Color.Red, form.dgvServers.Rows(1).DefaultCellStyle.BackColor)
        Assert.Equal(Unavailable, Cell(1, 1).ToolTipText)
        Assert.Equal(Color.Empty, form.dgvServers.Rows(2).DefaultCellStyle.BackColor)
        Assert.Equal("", Cell(2, 1).ToolTipText)
    End Sub

    <Fact>
    Public Sub TickShowsTheColourOnScreen()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        Pump(300)
        Tick()
        Pump(300)
        ' One pixel, three pixels inside the bottom right of the address cell, away from grid
        ' lines and text. The window must be uncovered on a live screen. ToArgb is compared
        ' because a named Color is not equal to the same colour read back from a bitmap.
        Dim rectangle As Rectangle = form.dgvServers.GetCellDisplayRectangle(1, 0, False)
        Using screen As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(screen)
                g.CopyFromScreen(form.dgvServers.PointToScreen(New Point(rectangle.Right - 3, rectangle.Bottom - 3)), Point.Empty, screen.Size)
            End Using
            Assert.Equal(Color.Green.ToArgb(), screen.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub AnAddressThatDoesNotResolveIsOfflineBeforeAnyServerAnswered()
        Start({"Typo", "nosuchhost.invalid", "250", "True", "True"})
        ' Clears the program's shared last reply, so the header click sees no answer from any
        ' earlier ping.
        Examples.System.Net.NetworkInformation.PingTest.PingExample.reply = Nothing
        ClickRowHeader(0)
        Assert.Equal(Unavailable, Cell(0, 0).ToolTipText)
        Tick()
        Assert.Equal(Color.Red, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
    End Sub

    <Fact>
    Public Sub AlertShowsABalloonWhenAServerGoesOfflineAndBack()
        Start({"Local", "127.0.0.1", "250", "True", "True"})
        Tick()
        Assert.Equal(Color.Green, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
        ' The first pass finds the server online, and no balloon appears, because nothing has
        ' changed yet.
        Assert.Equal("", form.ntfyTray.BalloonTipText)
        ' Changing the address cell directly sends the next ping to a host that cannot resolve.
        Cell(0, 1).Value = "nosuchhost.invalid"
        Tick()
        Assert.Equal("OFFLINE", form.ntfyTray.BalloonTipTitle)
        ' The default offline message, with the row's name as {0} and its address as {1}.
        Assert.Equal("Local,at nosuchhost.invalid, is not responding to our ping.", form.ntfyTray.BalloonTipText)
        Cell(0, 1).Value = "127.0.0.1"
        Tick()
        Assert.Equal(Color.Green, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
        Assert.Equal("ONLINE", form.ntfyTray.BalloonTipTitle)
        Assert.Equal("Local,at 127.0.0.1, has started to respond to our ping.", form.ntfyTray.BalloonTipText)
    End Sub

    <Fact>
    Public Sub AlertStaysQuietForARowWithoutAlert()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        Tick()
        Cell(0, 1).Value = "nosuchhost.invalid"
        Tick()
        Assert.Equal(Color.Red, form.dgvServers.Rows(0).DefaultCellStyle.BackColor)
        ' With alert off, the row still turns red, but no balloon appears.
        Assert.Equal("", form.ntfyTray.BalloonTipText)
    End Sub

    <Fact>
    Public Sub RowHeaderClickPingsTheRowAtOnce()
        ' Monitor is off, yet the header click still pings, and every cell of the row gets the
        ' ping tooltip, not only the address.
        Start({"Local", "127.0.0.1", "250", "False", "False"})
        form.tmrPINGER.Stop()
        ClickRowHeader(0)
        Assert.All(form.dgvServers.Rows(0).Cells.Cast(Of DataGridViewCell), Sub(c) Assert.StartsWith("Ping (ms): ", c.ToolTipText))
    End Sub

    <Fact>
    Public Sub EditingAddsServersAndMendsBadTimeouts()
        Start({"Local", "127.0.0.1", "250", "False", "False"})
        form.tmrPINGER.Stop()
        Edit(1, 0, "New")
        Assert.Equal(3, form.dgvServers.Rows.Count)
        ' Naming a server in the new row adds it and gives it a timeout of "180". A timeout that
        ' is not a number is also replaced by "180", while a valid number stays.
        Assert.Equal("180", Cell(1, 2).Value)
        Edit(0, 2, "abc")
        Assert.Equal("180", Cell(0, 2).Value)
        Edit(0, 2, "30")
        Assert.Equal("30", Cell(0, 2).Value)
    End Sub

    <Fact>
    Public Sub ClosingWithYesSavesTheGrid()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        form.tmrPINGER.Stop()
        Cell(0, 0).Value = "Renamed"
        ' Queued before Close, since Close asks its question modally; the later Start with no
        ' servers then reads what the close saved.
        Answer("Yes")
        form.Close()
        Start()
        Assert.Equal({"Renamed", "127.0.0.1", "250", True, False}, Values(0))
        ' A grid with no named server is saved as a file with no rows, which loads as an empty grid.
        form.tmrPINGER.Stop()
        ' With the only name blanked, the reload shows just the new-row line.
        Cell(0, 0).Value = ""
        Answer("Yes")
        form.Close()
        Start()
        Assert.Equal(1, form.dgvServers.Rows.Count)
    End Sub

    <Fact>
    Public Sub ClosingWithNoOrCancelWritesNothing()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        form.tmrPINGER.Stop()
        Dim before As String = File.ReadAllText(serversFile)
        Cell(0, 0).Value = "Renamed"
        ' Cancel keeps the form open; No closes it, and the file text stays byte for byte the
        ' same.
        Answer("Cancel")
        form.Close()
        Assert.True(form.Visible)
        Answer("No")
        form.Close()
        Assert.False(form.Visible)
        Assert.Equal(before, File.ReadAllText(serversFile))
    End Sub

    <Fact>
    Public Sub BrowseTakesAnExistingFile()
        Start()
        form.tmrPINGER.Stop()
        Dim other As String = Path.Combine(folder, "Other.xml")
        File.WriteAllText(other, "<DocumentElement />")
        ' Shows the Options tab so the button is on the shown page and can take the click.
        form.tbcMain.SelectedIndex = 1
        ' The path goes to the file dialog, then No to the question that follows; the text box and
        ' the in-memory setting take the path either way.
        Answer(other, "No")
        form.btnBrowse.PerformClick()
        Assert.Equal(other, form.txtBrowse.Text)
        Assert.Equal(other, My.Settings.SettingsFile)
        ' A restart reads the choice from the store, so it is saved before the new instance starts.
        Answer(other, "Yes")
        form.btnBrowse.PerformClick()
        My.Settings.Reload()
        Assert.Equal(other, My.Settings.SettingsFile)
    End Sub

    <Fact>
    Public Sub BrowseToANewFileSavesTheServersThereOnClose()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        form.tmrPINGER.Stop()
        Dim other As String = Path.Combine(folder, "New.xml")
        form.tbcMain.SelectedIndex = 1
        ' The file does not exist yet. Answers not used by the browse dialogs are still queued
        ' when Close asks its question.
        Answer(other, "Yes", "Yes")
        form.btnBrowse.PerformClick()
        form.Close()
        Assert.Contains("<servName>Local</servName>", File.ReadAllText(other))
    End Sub

    <Fact>
    Public Sub TestOfflineMessageShowsItAndKeepsIt()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        form.tmrPINGER.Stop()
        form.tbcMain.SelectedIndex = 1
        ' {0} takes the first row's name and {1} its address. The reload shows the new text was
        ' saved, while the online message keeps its default.
        form.txtDisplayText.Text = "{0} ({1}) is down"
        form.btnTestDisplay.PerformClick()
        Assert.Equal("OFFLINE", form.ntfyTray.BalloonTipTitle)
        Assert.Equal("Local (127.0.0.1) is down", form.ntfyTray.BalloonTipText)
        My.Settings.Reload()
        Assert.Equal("{0} ({1}) is down", My.Settings.OfflineMessage)
        Assert.Equal("{0},at {1}, has started to respond to our ping.", My.Settings.OnlineMessage)
    End Sub

    <Fact>
    Public Sub TestOnlineMessageShowsItAndKeepsIt()
        Start({"Local", "127.0.0.1", "250", "True", "False"})
        form.tmrPINGER.Stop()
        form.tbcMain.SelectedIndex = 1
        form.txtOnlineDisplay.Text = "{0} ({1}) is up"
        form.btnTestOnline.PerformClick()
        Assert.Equal("ONLINE", form.ntfyTray.BalloonTipTitle)
        Assert.Equal("Local (127.0.0.1) is up", form.ntfyTray.BalloonTipText)
        My.Settings.Reload()
        Assert.Equal("{0} ({1}) is up", My.Settings.OnlineMessage)
    End Sub

    <Fact>
    Public Sub TrayDoubleClickHidesAndShowsTheWindow()
        Start()
        form.tmrPINGER.Stop()
        Dim doubleClick As New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)
        ' The same double click twice: the first hides the window, the second shows it again.
        Raise(form.ntfyTray, "OnMouseDoubleClick", doubleClick)
        Assert.False(form.Visible)
        Raise(form.ntfyTray, "OnMouseDoubleClick", doubleClick)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub FirstStartKeepsBothMessages()
        ' An empty path stands for a first start; the form then picks a path ending in
        ' Settings.xml and stores both default messages.
        My.Settings.SettingsFile = ""
        form = New Form1
        form.Show()
        form.tmrPINGER.Stop()
        My.Settings.Reload()
        Assert.EndsWith("Settings.xml", My.Settings.SettingsFile)
        Assert.Equal("{0},at {1}, is not responding to our ping.", My.Settings.OfflineMessage)
        Assert.Equal("{0},at {1}, has started to respond to our ping.", My.Settings.OnlineMessage)
    End Sub

    <Fact>
    Public Sub ShutdownSavesTheSettings()
        ' Saving first puts the old value in the store; the new path is set only in memory, so the
        ' reload sees it only if OnShutdown saved it.
        My.Settings.Save()
        My.Settings.SettingsFile = Path.Combine(folder, "Chosen.xml")
        Raise(My.Application, "OnShutdown")
        My.Settings.Reload()
        Assert.Equal(Path.Combine(folder, "Chosen.xml"), My.Settings.SettingsFile)
    End Sub
End Class
