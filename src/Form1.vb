' Server Watch keeps a grid of servers, pings the ones marked for monitoring on a timer, and shows
' each server's state as a row colour with tray balloons when that state changes. The grid rows
' are loaded from an XML settings file at start and written back to the same file on close when
' the user agrees. The row colour is the only record of the last known state, so the timer
' compares against it to decide whether an online or offline message is due. The change flag links
' cell edits, the browse button and the closing prompt, and the message templates come from text
' boxes that are saved to application settings.
Imports System.IO
Imports System.Xml

Public Class Form1
    ''' <summary>
    ''' Last ping time in milliseconds, shared by the timer and the row-header click; values above
    ''' 10000 are shown as unavailable.
    ''' </summary>
    Dim MillisecondPING As Integer
    ''' <summary>
    ''' Stays False until the donation page first finishes loading, so that first load is allowed
    ''' and every later navigation is sent to an outside program.
    ''' </summary>
    Dim bAllowNavigation As Boolean = False
    ''' <summary>
    ''' Set by any cell change or by choosing to save into a new file, and read when closing to
    ''' decide whether to offer a save.
    ''' </summary>
    Dim bChanged As Boolean = False
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bChanged = True Then
            Select Case MessageBox.Show("Would you like to save any changes?", "Server Watch Closing", MessageBoxButtons.YesNoCancel)
                Case Windows.Forms.DialogResult.Yes
                    ' The table is named "Settings" because Form1_Load only reads a table of that
                    ' name back.
                    Dim myTable As DataTable = DataGridViewToDataTable(Me.dgvServers, "Settings")
                    ' FileMode.Create overwrites any existing file at the settings path.
                    Dim myFileStream = New FileStream(My.Settings.Item("SettingsFile").ToString, FileMode.Create)
                    myTable.WriteXml(myFileStream)
                    myFileStream.Close()
                Case Windows.Forms.DialogResult.No
                    'Do nothing.
                Case Windows.Forms.DialogResult.Cancel
                    ' Cancelling stops the close, so the form stays open with its changes.
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Replaces Null/blank objects with a default value
    ''' </summary>
    ''' <param name="o">the object to look at</param>
    ''' <param name="DefaultValue">value use if there was nothing in o</param>
    ''' <returns>o if there was a value, else DefaultValue</returns>
    Shared Function IfNullObj(ByVal o As Object, Optional ByVal DefaultValue As String = "") As String
        ' Starts as "" so the Catch branch returns an empty string.
        Dim strReturn As String = ""
        Try
            If o Is DBNull.Value Then
                strReturn = DefaultValue
            ElseIf o.ToString = "" Then
                ' An empty string stays empty unless the default is a Boolean word, e.g.
                ' IfNullObj("", False) gives "False" while IfNullObj("", 250) gives "".
                If DefaultValue.ToLower = "true" Or DefaultValue.ToLower = "false" Then
                    strReturn = DefaultValue
                End If
            Else
                ' Any other value is returned as its text; DBNull instead takes the default, so
                ' IfNullObj(DBNull.Value, 250) gives "250".
                strReturn = o.ToString
            End If
            Return strReturn
        Catch ex As Exception
            Return strReturn
        End Try
    End Function

    ''' <summary>
    ''' Converts the grid into a datatable
    ''' </summary>
    ''' <param name="dtg">The datagrid you are wanting to convert</param>
    ''' <param name="DataTableName">The name you want to assign to your data table.  Default is myDataTable</param>
    ''' <returns>a data table of the grids view with exact column and row count</returns>
    Shared Function DataGridViewToDataTable(ByVal dtg As DataGridView, Optional ByVal DataTableName As String = "myDataTable") As DataTable
        Try
            Dim dt As New DataTable(DataTableName)
            Dim r As DataRow
            ' Last column index, used to copy cells by position so the table columns match the
            ' grid's order.
            Dim intColCount As Integer = dtg.ColumnCount - 1
            For Each col As DataGridViewColumn In dtg.Columns
                Dim c As New DataColumn
                ' Columns take the grid column's Name, not its header text, and so become the
                ' element names in the saved XML.
                c.ColumnName = col.Name
                dt.Columns.Add(c)
            Next

            For Each row As DataGridViewRow In dtg.Rows
                r = dt.NewRow
                For i As Integer = 0 To intColCount
                    ' Blank cells become "" so the first-column test below works on strings.
                    r(i) = IfNullObj(row.Cells(i).Value)
                Next
                ' A row with no server name is dropped, which also drops the grid's empty
                ' new-entry row.
                If r(0) = "" Then
                    'Don't add an empty row
                Else
                    dt.Rows.Add(r)
                End If
            Next
            Return dt
        Catch e As Exception
            ' Any failure while copying gives Nothing instead of a partial table.
            Return Nothing
        End Try
    End Function

    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' A path under two characters counts as unset, and the default Settings.xml in the program
        ' folder is stored at once.
        If My.Settings.Item("SettingsFile").ToString.Length < 2 Then
            My.Settings.Item("SettingsFile") = Application.StartupPath + "\Settings.xml"
            My.Settings.Save()
        Else
            txtBrowse.Text = My.Settings.Item("SettingsFile").ToString
        End If

        txtDisplayText.Text = My.Settings.Item("OfflineMessage")
        txtOnlineDisplay.Text = My.Settings.Item("OnlineMessage")

        ' Keeps the designer's columns instead of creating new ones from data.
        Me.dgvServers.AutoGenerateColumns = False

        If My.Computer.FileSystem.FileExists(My.Settings.Item("SettingsFile").ToString) Then
            Dim sr As XmlReader = XmlReader.Create(My.Settings.Item("SettingsFile").ToString)
            Dim ds As New DataSet
            ds.ReadXml(sr) 'Reads the xml content into a dataset.

            ' A file saved from an empty grid holds no Settings table and loads no rows.
            If ds.Tables.Contains("Settings") Then
                For Each myRow As DataRow In ds.Tables("Settings").Rows
                    ' Values must follow the grid's column order: name, address, timeout, active,
                    ' alert. The ping loop reads them by index 0 to 4. The default 250 arrives as the
                    ' string "250"; active and alert become Booleans, which the check boxes draw.
                    dgvServers.Rows.Add(IfNullObj(myRow(0)), IfNullObj(myRow(1)), IfNullObj(myRow(2), 250), CBool(IfNullObj(myRow(3), False)), CBool(IfNullObj(myRow(4), False)))
                Next
            End If
            ' The reader is closed after the rows are copied so the settings file is released for
            ' saving on close.
            sr.Close()
            ds.Clear()
        End If

        ' Filling the grid may raise cell-change events; clearing the flag here means closing
        ' without edits asks nothing.
        bChanged = False
    End Sub

    Private Sub dgvServers_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvServers.CellEndEdit
        If bChanged = True Then
            ' Val turns text that is not a number into 0, so a blank, zero or non-numeric timeout
            ' is replaced by "180" with a warning sound, e.g. "abc" becomes "180".
            If CInt(Val(dgvServers.Rows(e.RowIndex).Cells.Item(2).Value)) < 1 Then
                My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
                dgvServers.Rows(e.RowIndex).Cells.Item(2).Value = "180"
            End If
        End If
    End Sub

    Private Sub dgvServers_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvServers.CellValidating

    End Sub

    Private Sub dgvServers_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvServers.CellValueChanged
        ' Every change to any cell marks the grid as unsaved.
        bChanged = True
    End Sub

    Private Sub dgvServers_ColumnAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvServers.ColumnAdded
        ' Only the listed header texts are renamed; other columns keep their header.
        Select Case e.Column.HeaderText
            Case "servName"
                e.Column.HeaderText = "Server Name"
            Case "servAddress"
                e.Column.HeaderText = "Server Address"
            Case "servTimeout"
                e.Column.HeaderText = "Timeout"
            Case "servActive"
                e.Column.HeaderText = "Monitor?"
            Case "servAlert"
                e.Column.HeaderText = "Alert"
        End Select
    End Sub

    Private Sub tmrPINGER_Tick(sender As System.Object, e As System.EventArgs) Handles tmrPINGER.Tick
        ' An error on any statement moves on to the next one, so one bad row does not stop the
        ' rest of the pass.
        On Error Resume Next

        ' The first tick comes after the designer's interval; every later tick comes 10 seconds
        ' apart.
        tmrPINGER.Interval = 10000
        ' Stops one short of the last row, which in a grid that lets users add rows is the empty
        ' new-entry row.
        For i = 0 To (dgvServers.Rows.Count - 2)
            ' This checks the grid's current row, not row i, so while any edit is uncommitted the
            ' whole pass skips every row.
            If dgvServers.IsCurrentRowDirty = False Then

                ' Column 3 is the Monitor check box; unchecked rows are left with their colour and
                ' tooltips as they were.
                If dgvServers.Rows(i).Cells.Item(3).Value = True Then
                    Dim mySW As New clsServerWatch

                    ' Column 1 is the address and column 2 the timeout passed to the check.
                    If mySW.isOnline(dgvServers.Rows.Item(i).Cells.Item(1).Value, dgvServers.Rows.Item(i).Cells.Item(2).Value) = True Then
                        ' Red to green is a recovery, so only then is the online message
                        ' considered.
                        If dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Red Then
                            Dim myOnlineMessage As String
                            dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Green
                            ' Column 4 is the Alert check box; the template's {0} becomes the
                            ' server name and {1} the address.
                            If dgvServers.Rows(i).Cells.Item(4).Value = True Then
                                myOnlineMessage = String.Format(txtOnlineDisplay.Text, dgvServers.Rows(i).Cells.Item(0).Value, dgvServers.Rows(i).Cells.Item(1).Value)
                                With ntfyTray
                                    .BalloonTipIcon = ToolTipIcon.Info
                                    .BalloonTipTitle = "ONLINE"
                                    .BalloonTipText = myOnlineMessage
                                    .ShowBalloonTip(3000)
                                End With
                            End If
                        ElseIf dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Green Then
                            ' Do Nothing
                        Else
                            ' A row with neither colour has not been checked yet, so it turns
                            ' green without a balloon.
                            dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Green
                        End If

                        ' The ping time is read from the same object after the check.
                        Me.MillisecondPING = mySW.PingTime

                        For Each c As DataGridViewCell In dgvServers.Rows(i).Cells
                            If MillisecondPING > 10000 Then
                                c.ToolTipText = "Server is unavalible, presumably offline"
                            Else
                                c.ToolTipText = "Ping (ms): " & MillisecondPING
                            End If
                        Next
                    Else
                        ' Only green to red counts as going offline; a row already red shows
                        ' nothing again.
                        If dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Green Then
                            Dim myOfflineMessage As String
                            dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Red
                            If dgvServers.Rows(i).Cells.Item(4).Value = True Then
                                myOfflineMessage = String.Format(txtDisplayText.Text, dgvServers.Rows(i).Cells.Item(0).Value, dgvServers.Rows(i).Cells.Item(1).Value)
                                With ntfyTray
                                    .BalloonTipIcon = ToolTipIcon.Error
                                    .BalloonTipTitle = "OFFLINE"
                                    .BalloonTipText = myOfflineMessage
                                    .ShowBalloonTip(3000)
                                End With
                            End If
                        ElseIf dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Red Then
                            ' Do Nothing
                        Else
                            ' A first check that fails turns the row red without a balloon.
                            dgvServers.Rows(i).DefaultCellStyle.BackColor = Color.Red
                        End If

                        Me.MillisecondPING = mySW.PingTime

                        For Each c As DataGridViewCell In dgvServers.Rows(i).Cells
                            If MillisecondPING > 10000 Then
                                c.ToolTipText = "Server is unavalible, presumably offline"
                            Else
                                c.ToolTipText = "Ping (ms): " & MillisecondPING
                            End If
                        Next
                    End If
                Else
                    ' Do nothing
                End If
            End If
        Next i
        ' Mono's grid does not repaint when a row's colour changes: the new colours are drawn now.
        dgvServers.Invalidate()
    End Sub

    Private Sub dgvServers_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvServers.RowHeaderMouseClick
        ' A click on a row header pings that row at once, whether or not it is marked for
        ' monitoring, and updates only its tooltips, not its colour.
        Dim MyServerWatch As New clsServerWatch

        MillisecondPING = MyServerWatch(dgvServers.Rows(e.RowIndex).Cells.Item(1).Value, dgvServers.Rows(e.RowIndex).Cells.Item(2).Value)

        For Each c As DataGridViewCell In dgvServers.Rows(e.RowIndex).Cells
            If MillisecondPING > 10000 Then
                c.ToolTipText = "Server is unavalible, presumably offline"
            Else
                c.ToolTipText = "Ping (ms): " & MillisecondPING
            End If
        Next
    End Sub

    Private Sub webDonate_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles webDonate.DocumentCompleted
        bAllowNavigation = True
    End Sub

    Private Sub webDonate_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles webDonate.Navigating
        ' Without a network the page is replaced by a message.
        If My.Computer.Network.IsAvailable = False Then
            webDonate.DocumentText = "No internet connection avalible, this program will only work on your local network (IE. 192.168.X.X, 10.0.X.X, etc.)"
        End If

        If bAllowNavigation = True Then
            ' After the first page has loaded, every navigation inside the control is cancelled
            ' and, where allowed, handed to the system instead.
            e.Cancel = True
            ' Any link containing this text opens the fixed button address rather than the link
            ' itself.
            If e.Url.OriginalString.Contains("paypal") Then
                Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID")
            ElseIf e.Url IsNot Nothing AndAlso e.Url.IsAbsoluteUri AndAlso
                (e.Url.Scheme = Uri.UriSchemeHttp OrElse e.Url.Scheme = Uri.UriSchemeHttps OrElse e.Url.Scheme = Uri.UriSchemeMailto) Then
                ' Only absolute http, https and mailto links are opened; other schemes are
                ' silently dropped.
                Process.Start(e.Url.AbsoluteUri)
            End If
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim myDialogBox = New OpenFileDialog()
        With myDialogBox
            ' Lets the user type a new file name, which the branch below offers to create.
            .CheckFileExists = False
            .DefaultExt = ".xml"
            .FileName = Me.txtBrowse.Text
            .InitialDirectory = Application.StartupPath
        End With
        If myDialogBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' An existing file becomes the settings path and can be loaded by restarting.
            If My.Computer.FileSystem.FileExists(myDialogBox.FileName) = True Then
                Me.txtBrowse.Text = myDialogBox.FileName
                My.Settings.Item("SettingsFile") = myDialogBox.FileName
                Select Case MessageBox.Show("Would you like to restart the application with these settings instead?", "Server Watch 4", MessageBoxButtons.YesNo)
                    Case Windows.Forms.DialogResult.Yes
                        My.Settings.Save()
                        ' The new instance reads the saved path at start; closing this one still
                        ' runs the save prompt if there are changes.
                        Process.Start(Application.ExecutablePath)
                        Me.Close()
                    Case Windows.Forms.DialogResult.No
                End Select
            Else
                Select Case MessageBox.Show("File does not exsist, save current settings in this file?", "Server Watch 4", MessageBoxButtons.YesNoCancel)
                    Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort, Windows.Forms.DialogResult.Retry, Windows.Forms.DialogResult.Ignore
                    Case Windows.Forms.DialogResult.Yes
                        ' Marking the grid changed makes the closing prompt offer to write the
                        ' current rows into the new file.
                        bChanged = True
                        Me.txtBrowse.Text = myDialogBox.FileName
                        My.Settings.Item("SettingsFile") = myDialogBox.FileName
                    Case Windows.Forms.DialogResult.No
                        ' The path is changed without marking changes, so the current rows are not
                        ' written to it.
                        Me.txtBrowse.Text = myDialogBox.FileName
                        My.Settings.Item("SettingsFile") = myDialogBox.FileName
                        Select Case MessageBox.Show("Would you like to restart the application with these settings instead?", "Server Watch 4", MessageBoxButtons.YesNo)
                            Case Windows.Forms.DialogResult.Yes
                                My.Settings.Save()
                                Process.Start(Application.ExecutablePath)
                                Me.Close()
                        End Select
                End Select
            End If
        End If
    End Sub

    Private Sub btnTestDisplay_Click(sender As System.Object, e As System.EventArgs) Handles btnTestDisplay.Click
        Dim myDisplay As String
        myDisplay = String.Format(txtDisplayText.Text, Me.dgvServers.Rows(0).Cells.Item(0).Value, Me.dgvServers.Rows(0).Cells.Item(1).Value)
        With ntfyTray
            .BalloonTipIcon = ToolTipIcon.Error
            .BalloonTipTitle = "OFFLINE"
            .BalloonTipText = myDisplay
            .ShowBalloonTip(3000)
        End With
        ' Testing also stores the template so the next start loads it.
        My.Settings.OfflineMessage = txtDisplayText.Text
        My.Settings.Save()
    End Sub

    Private Sub btnTestOnline_Click(sender As System.Object, e As System.EventArgs) Handles btnTestOnline.Click
        Dim myDisplay As String
        myDisplay = String.Format(txtOnlineDisplay.Text, Me.dgvServers.Rows(0).Cells.Item(0).Value, Me.dgvServers.Rows(0).Cells.Item(1).Value)
        With ntfyTray
            .BalloonTipIcon = ToolTipIcon.Info
            .BalloonTipTitle = "ONLINE"
            .BalloonTipText = myDisplay
            .ShowBalloonTip(3000)
        End With
        ' The online template is stored the same way as the offline one.
        My.Settings.OnlineMessage = txtOnlineDisplay.Text
        My.Settings.Save()
    End Sub

    Private Sub ntfyTray_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ntfyTray.MouseDoubleClick
        ' Double-clicking the tray icon toggles between hidden and shown.
        If Me.Visible = True Then
            Me.Hide()
        ElseIf Me.Visible = False Then
            Me.Show()
        End If
    End Sub
End Class
